/*
 * Drives the editor's Lister on a small saved project: editing a runway row through the properties
 * dialog, reordering linked parking spots, and naming library objects in the Scenery Objects list.
 * For each test the constructor builds the project in memory, saves it beside the fixture's
 * version folder, opens it in a shown MainEditor and opens the Lister on the Runways list. Private
 * handlers are called through reflection. Because the edit handler blocks in a modal dialog, a
 * timer answers that dialog from the message loop. Dispose hides the reused dialog and closes both
 * windows.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Listers;
using WelnoVex.AirportDesignEditor.Shapes;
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
    /// <summary>The Lister's Edit through the properties dialog the program makes once, its parking order over linked spots, and its Scenery Objects rows.</summary>
    [Collection("Editor")]
    public class ListerEditingTests : IDisposable
    {
        private readonly MainEditor main;
        private readonly Lister lister;
        private readonly ObjectListView list;
        private readonly Runway runway;

        public ListerEditingTests(EditorFixture editor)
        {
            var project = new SceneryFile { ProjectName = "KEDT" };
            var airport = add(project, new Airport { ICAO = "KEDT", AirportName = "Edit Field", Latitude = 47.45, Longitude = -122.3 });
            add(airport, new Runway { Length = 2000, Width = 45, Position = new FSPoint(47.45, -122.3) });
            var parkings = add(airport, new TaxiParkingCollection());
            var points = add(airport, new SceneryObject { Type = SceneryObjectType.TaxiwayPointCollection });
            var paths = add(airport, new TaxiPathCollection());
            var types = new[] { ParkingType.Ramp_GA_Small, ParkingType.Ramp_Cargo };
            // Each parking spot i has a taxi point at the same longitude, 0.0005 degrees south of
            // it, plus a parking link from point i to spot i. A link end that followed the wrong
            // spot would land 0.001 degrees off.
            for (int i = 0; i < types.Length; i++)
            {
                add(parkings, new TaxiwayParking { ParkingType = types[i], Number = i + 1, Index = i, Position = new FSPoint(47.451, -122.301 + i * 0.001) });
                add(points, new TaxiwayPoint { Index = i, Position = new FSPoint(47.4505, -122.301 + i * 0.001) });
                add(paths, new TaxiwayPath { PathType = TaxiPathType.Parking, PathStart = i, PathEnd = i });
            }
            // The library object sits inside a LibraryObject-typed SceneryObject that holds the
            // position. add returns its item, so the outer add hands that object on as the parent.
            add(add(airport, new SceneryObject { Type = SceneryObjectType.LibraryObject, Position = new FSPoint(47.452, -122.299) }),
                new LibraryObject { GUID = new Guid("d6a2a0b5-2441-5be1-ae93-81e2e0d02b93"), Name = "Hangar medium" });
            string file = Path.Combine(Path.GetDirectoryName(editor.VersionFolder), "kedt.ad4");
            project.Save(file);
            // As Program.Main makes it, before the main window.
            if (G.PropertyDialog == null) G.PropertyDialog = new SYRITIACommonPropertiesDialog();
            main = new MainEditor();
            main.Show();
            main.OpenProject(file);
            // The runway is taken from FSEnvironment.CurrentAirport after opening, so the
            // assertions read the object the editor holds.
            runway = FSEnvironment.CurrentAirport.Items.OfType<Runway>().Single();
            lister = main.ShowList(ListType.Runways);
            // The list control is a private field of Lister and is read through reflection.
            list = (ObjectListView)typeof(Lister).GetField("objectList1", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(lister);
        }

        public void Dispose()
        {
            // The dirty flag is shared across the Editor collection, and some tests there expect
            // it to start false, so it is cleared here.
            G.ProjectIsDirty = false;
            // The dialog is made once and reused by every test, so it is hidden rather than
            // closed.
            G.PropertyDialog.Hide();
            lister.Close();
            main.Close();
        }

        /// <summary>
        /// Links item under parent in both directions and returns item, so calls can nest, as with
        /// the library object.
        /// </summary>
        private static T add<T>(SceneryBase parent, T item) where T : SceneryBase
        {
            item.Parent = parent;
            parent.Items.Add(item);
            return item;
        }

        /// <summary>
        /// Returns the model object of row i. Its indexer reads a column value by name, as in
        /// view(0)["Length"].
        /// </summary>
        private FSPropertiesView view(int i)
        {
            return (FSPropertiesView)((OLVListItem)list.Items[i]).RowObject;
        }

        private void call(string method)
        {
            // The handlers take a sender and event arguments, and new object[2] passes null for
            // both.
            typeof(Lister).GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(lister, new object[2]);
        }

        /// <summary>Edit on the first row, as a user clicks it; the dialog, once it shows modal, gets the runway length and Save. Whether it came up enabled.</summary>
        private bool editFirstRowLength(decimal length)
        {
            // Returns whether the dialog came up enabled when it showed modally.
            bool enabled = false;
            // The timer starts before OnEditClick because the click does not return until the
            // dialog closes. Its ticks run from the modal loop.
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                Form dialog = G.PropertyDialog;
                // The dialog may already be visible without being modal, as after EditSelection,
                // so the tick waits until it is shown modally.
                if (!dialog.Visible || !dialog.Modal) return;
                timer.Stop();
                // A disabled dialog is cancelled so that the modal call returns and the method can
                // report false.
                if (!(enabled = dialog.Enabled)) { dialog.DialogResult = DialogResult.Cancel; return; }
                ((NumericUpDown)dialog.Controls.Find("runwayLength", true)[0]).Value = length;
                // Save is clicked through BeginInvoke so that it runs after this tick handler
                // returns.
                dialog.BeginInvoke(new Action(((Button)dialog.Controls.Find("saveButton", true)[0]).PerformClick));
            };
            timer.Start();
            list.Items[0].Selected = true;
            call("OnEditClick");
            // The timer is stopped again here in case no modal dialog appeared to stop it.
            timer.Stop();
            return enabled;
        }

        [Fact]
        public void EditFromTheListOpensAnEnabledDialogThatSavesWhileTheMapShowsIt()
        {
            // The runway's map shape is selected and edited first. This leaves the dialog showing
            // non-modally while the list edit opens it modally.
            G.Selection.Add((SYRITIAShapeBase)runway.Tag);
            main.EditSelection();
            Assert.True(G.PropertyDialog.Visible);
            Assert.True(editFirstRowLength(2500));
            Assert.Equal(2500, runway.Length);
            // The list row is refreshed as well: its Length column reads back 2500.
            Assert.Equal(2500d, Convert.ToDouble(view(0)["Length"]));
        }

        [Fact]
        public void AnEditFromTheListIsUndone()
        {
            editFirstRowLength(3000);
            Assert.Equal(3000, runway.Length);
            // One undo takes the length from 3000 back to the 2000 the project was saved with.
            main.UndoMap();
            Assert.Equal(2000, runway.Length);
        }

        [Fact]
        public void RandomParkingOrderOverLinkedSpotsIsSavedWithTheLinksOnTheirSpots()
        {
            // Shuffling the two spots puts Ramp_Cargo before Ramp_GA_Small. Loading another list
            // stores that order, and SaveProject(false) writes it to the opened file, which is
            // then read back.
            lister.LoadList(ListType.Parking);
            call("OnSetRandomParkingClick");
            lister.LoadList(ListType.Runways);
            main.SaveProject(false);
            Airport airport = SceneryFile.Open(FSEnvironment.SceneryFile.Filename).Items.OfType<Airport>().Single();
            var parkings = airport.Items.OfType<TaxiParkingCollection>().Single().Items.Cast<TaxiwayParking>().ToList();
            var points = airport.Items.Single(c => c.Type == SceneryObjectType.TaxiwayPointCollection).Items.Cast<TaxiwayPoint>().ToList();
            Assert.Equal(new[] { ParkingType.Ramp_Cargo, ParkingType.Ramp_GA_Small }, parkings.Select(p => p.ParkingType).ToArray());
            // The spots are reindexed 0 and 1 in their new order, so each link's PathEnd must have
            // moved with its spot.
            Assert.Equal(new[] { 0, 1 }, parkings.Select(p => p.Index));
            // Each link runs straight up from its taxi point to the spot it was drawn to.
            foreach (TaxiwayPath path in airport.Items.OfType<TaxiPathCollection>().Single().Items)
                Assert.Equal(points.Single(p => p.Index == path.PathStart).Position.Longitude.Decimal, parkings.Single(p => p.Index == path.PathEnd).Position.Longitude.Decimal, 6);
        }

        [Fact]
        public void SceneryObjectsNamesEachLibraryObject()
        {
            // The row name comes from the LibraryObject nested under the scenery object, which is
            // given no name of its own.
            lister.LoadList(ListType.SceneryObjects);
            Assert.Equal("Hangar medium", view(0)["Name"]);
        }
    }
}
