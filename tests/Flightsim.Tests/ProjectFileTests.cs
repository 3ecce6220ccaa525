/*
 * Saves a scenery file holding one airport with one child object to a temporary folder, opens it
 * again, and checks that the opened copy has the same fields and a rebuilt parent chain. The
 * folder gets a random name and is deleted in the finally block even when an assertion fails.
 */
using System.IO;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using Xunit;

namespace Flightsim.Tests
{
    public class ProjectFileTests
    {
        [Fact]
        public void SaveThenOpenBringsBackTheSameAirport()
        {
            string folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(folder);
            try
            {
                var file = new SceneryFile();
                // Tag is given a bare object so that the null read back after Open shows that Tag
                // is not written to the file.
                var airport = new Airport { ICAO = "LSZH", AirportName = "Zurich", Latitude = 47.458056, Longitude = 8.548056, Altitude = 432, Parent = file, Tag = new object() };
                file.Items.Add(airport);
                var child = new SceneryObject { Name = "Tower", LockStatus = LockStatus.Locked, Parent = airport };
                airport.Items.Add(child);
                string path = Path.Combine(folder, "zurich.syritia");

                file.Save(path);
                SceneryFile opened = SceneryFile.Open(path);

                // ProjectName comes from the file name without its extension: zurich.syritia gives
                // zurich.
                Assert.Equal("zurich", opened.ProjectName);
                Assert.Equal(path, opened.FileInfo.FullName);
                Assert.True(opened.FileInfo.Length > 0);
                var back = Assert.IsType<Airport>(Assert.Single(opened.Items));
                Assert.Equal("LSZH", back.ICAO);
                Assert.Equal("Zurich", back.AirportName);
                // Latitude and Longitude were set directly but are read back through Position and
                // ARP, so both views of the reference point must agree.
                Assert.Equal(47.458056, back.Position.Latitude.Decimal);
                Assert.Equal(8.548056, back.ARP.Longitude.Decimal);
                Assert.Equal(432, back.Altitude);
                Assert.Same(opened, back.Parent);
                Assert.Null(back.Tag);
                SceneryBase tower = Assert.Single(back.Items);
                Assert.Equal("Tower", tower.Name);
                Assert.Equal(LockStatus.Locked, tower.LockStatus);
                Assert.Same(back, tower.Parent);
            }
            finally
            {
                Directory.Delete(folder, true);
            }
        }
    }
}
