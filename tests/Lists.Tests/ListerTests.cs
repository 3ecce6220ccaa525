using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor;
using WelnoVex.AirportDesignEditor.Enumerations;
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
    /// <summary>The Lister on a project opened in the editor: its lists, the parking order and the taxi designator indices.</summary>
    [Collection("Editor")]
    public class ListerTests : IDisposable
    {
        private readonly MainEditor main;
        private readonly Lister lister;
        private readonly ObjectListView list;

        public ListerTests(EditorFixture editor)
        {
            var airport = new Airport { ICAO = "KLST", AirportName = "List Field", Latitude = 47.45, Longitude = -122.3 };
            var project = new SceneryFile { ProjectName = "KLST" };
            add(project, airport);
            add(airport, new Runway { Length = 2000, Width = 45, Position = new FSPoint(47.45, -122.3) });
            add(airport, new Com { ComName = "TOWER", Frequency = 118.1 });
            var parkings = new TaxiParkingCollection();
            add(airport, parkings);
            var types = new[] { ParkingType.Ramp_GA_Small, ParkingType.GATE_Heavy, ParkingType.Ramp_Cargo, ParkingType.FuelTruck, ParkingType.GATE_Small };
            for (int i = 0; i < types.Length; i++)
                add(parkings, new TaxiwayParking { ParkingType = types[i], Number = i + 1, Index = i, Position = new FSPoint(47.451, -122.299 + i * 0.0005) });
            var names = new TaxiNameCollection();
            add(airport, names);
            foreach (var name in new[] { "", "A", "B", "C" }) add(names, new TaxiwayName { TaxiName = name, Index = names.Items.Count });
            string file = Path.Combine(Path.GetDirectoryName(editor.VersionFolder), "klst.ad4");
            project.Save(file);
            main = new MainEditor();
            main.Show();
            main.OpenProject(file);
            lister = new Lister(ListType.Parking);
            list = (ObjectListView)typeof(Lister).GetField("objectList1", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(lister);
        }

        public void Dispose()
        {
            lister.Close();
            main.Close();
        }

        private static void add(SceneryBase parent, SceneryBase item)
        {
            item.Parent = parent;
            parent.Items.Add(item);
        }

        private void call(string method)
        {
            typeof(Lister).GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(lister, method.StartsWith("On") ? new object[] { null, EventArgs.Empty } : null);
        }

        private SceneryBase row(int i)
        {
            return ((FSPropertiesView)((OLVListItem)list.Items[i]).RowObject).SceneryObject;
        }

        [Fact]
        public void EachListShowsItsObjects()
        {
            Assert.Equal(5, list.Items.Count);
            lister.LoadList(ListType.Runways);
            Assert.Equal(1, list.Items.Count);
            lister.LoadList(ListType.Comms);
            Assert.Equal("TOWER", ((Com)row(0)).ComName);
            lister.LoadList(ListType.TaxiDesignators);
            Assert.Equal(new[] { "", "A", "B", "C" }, Enumerable.Range(0, 4).Select(i => ((TaxiwayName)row(i)).TaxiName));
        }

        [Fact]
        public void RandomParkingOrderGroupsByTypeAndIsStoredReindexedOnLeavingTheList()
        {
            int dirty = 0;
            lister.ListIsDirty += () => dirty++;
            call("OnSetRandomParkingClick");
            lister.LoadList(ListType.Runways);
            var stored = FSEnvironment.CurrentAirport.Items.OfType<TaxiParkingCollection>().Single().Items.Cast<TaxiwayParking>().ToList();
            Assert.Equal(ParkingType.Ramp_Cargo, stored[0].ParkingType);
            Assert.All(stored.Skip(1).Take(2), p => Assert.StartsWith("GATE", p.ParkingType.ToString()));
            Assert.Equal(new[] { ParkingType.Ramp_GA_Small, ParkingType.FuelTruck }, stored.Skip(3).Select(p => p.ParkingType).ToArray());
            Assert.Equal(new[] { 0, 1, 2, 3, 4 }, stored.Select(p => p.Index).ToArray());
            Assert.Equal(1, dirty);
        }

        [Fact]
        public void DeletingATaxiDesignatorRenumbersTheRest()
        {
            lister.LoadList(ListType.TaxiDesignators);
            list.Items[2].Selected = true;
            call("DeleteItemsFromList");
            var names = FSEnvironment.CurrentAirport.Items.OfType<TaxiNameCollection>().Single().Items.Cast<TaxiwayName>();
            Assert.Equal(new[] { "0", "1A", "2C" }, names.Select(n => n.Index + n.TaxiName));
            Assert.Equal(3, list.Items.Count);
        }
    }
}
