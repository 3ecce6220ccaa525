/*
 * Unit tests for the airport record classes, with no editor involved. They cover how a runway
 * derives its numbers, designators and names from its heading and its parent airport's MagVar, and
 * which points count as on the runway or on its whole object. They also check how taxi paths and
 * starts turn runway IDs into number and designator, when a taxi sign is a duplicate, and where an
 * apron inserts a vertex. The last test checks that a full airport survives SceneryFile.Save and
 * Open. Records are linked by setting Parent, which is how the runway reaches the airport's
 * MagVar.
 */
using System.IO;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryFile;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.Flightsim.Types;
using Xunit;

namespace Flightsim.Tests
{
    public class AirportRecordTests
    {
        [Fact]
        public void RunwayEndsAndIdentsFollowTheMagneticHeading()
        {
            // With MagVar 4, the true heading of 97 gives a magnetic heading of 93, which rounds
            // to runway 09. The opposite end is 27, and a Left primary makes the secondary Right.
            var airport = new Airport { MagVar = 4 };
            var runway = new Runway { Parent = airport, Heading = 97 };
            runway.PrimaryRunwayDesignator = RunwayDesignator.Left;

            Assert.Equal(RunwayNumber.RWY09, runway.PrimaryRunwayNumber);
            Assert.Equal(RunwayNumber.RWY27, runway.SecondaryRunwayNumber);
            Assert.Equal(RunwayDesignator.Right, runway.SecondaryRunwayDesignator);
            Assert.Equal("09L/27R", runway.RunwayName);

            // A magnetic heading that rounds to zero is runway 36, not 00.
            runway.Heading = 362;
            // 362 minus the MagVar of 4 is 358, which rounds to 36. The opposite end is 18, which
            // keeps the Right designator.
            Assert.Equal("36L", runway.PrimaryRunwayID);
            Assert.Equal("18R", runway.SecondaryRunwayID);

            // The lister sets the heading, then the numbers it copies; those win.
            runway.Heading = 185;
            // Heading 185 alone would give 18 (181 magnetic). Setting North instead makes the
            // secondary end S, and the Center set on the secondary replaces the Right it got from
            // the Left primary.
            runway.PrimaryRunwayNumber = RunwayNumber.North;
            runway.SecondaryRunwayDesignator = RunwayDesignator.Center;
            Assert.Equal("NL/SC", runway.RunwayName);
        }

        [Fact]
        public void RunwayAreaIncludesOnlyActiveExtensionsAtTheirOwnEnd()
        {
            // A length of 1000 puts each runway end 500 m from the centre, and the primary end
            // lies toward 270 because the heading is 90. The active 100 m primary extension
            // reaches 600 m on that side, so a point 550 m out along 270 is on the object but off
            // the runway, while a point 550 m along 90 is off both. The point 30 m north lies
            // beyond half of the 40 m width.
            var runway = new Runway { Position = new FSPoint(47, 8), Heading = 90, Length = 1000, Width = 40 };
            runway.PrimaryExtension.Active = true;
            runway.PrimaryExtension.Length = 100;
            FSPoint beforePrimary = FSCoordMath.TerminalCoordinates(runway.Position, 550, 270, CoordMathMethod.KM_PER_DEGREE);
            FSPoint beyondSecondary = FSCoordMath.TerminalCoordinates(runway.Position, 550, 90, CoordMathMethod.KM_PER_DEGREE);
            FSPoint beside = FSCoordMath.TerminalCoordinates(runway.Position, 30, 0, CoordMathMethod.KM_PER_DEGREE);

            // PointOnRunway covers only the runway itself, while PointOnObject also takes in the
            // active primary extension.
            Assert.True(runway.PointOnRunway(runway.Position));
            Assert.False(runway.PointOnRunway(beforePrimary));
            Assert.True(runway.PointOnObject(beforePrimary));
            Assert.False(runway.PointOnObject(beyondSecondary));
            Assert.False(runway.PointOnObject(beside));
        }

        [Fact]
        public void RunwayPathAndStartNameTheirRunwayEnd()
        {
            // The runway ID is split into the number 27 and the Center designator.
            var path = new TaxiwayPath { PathType = TaxiPathType.Runway, RunwayID = "R27C" };
            Assert.Equal(RunwayNumber.RWY27, path.RunwayNumber);
            Assert.Equal(RunwayDesignator.Center, path.RunwayDesignator);

            // An ID that doesn't parse is ignored, so the path keeps R27C.
            path.RunwayID = "no runway";
            Assert.Equal("R27C", path.RunwayID);

            var start = new Start { RunwayNumber = RunwayNumber.RWY04, RunwayDesignator = RunwayDesignator.Right };
            // A Start formats its number with two digits followed by the designator letter.
            Assert.Equal("04R", start.RunwayID);
        }

        [Fact]
        public void TaxiSignIsADuplicateOnlyWithTheSamePlaceAndLabel()
        {
            // Matching position, heading and label make a duplicate. A different label, a latitude
            // 0.0001 degree away, or a Windsock at the same spot does not.
            var sign = new TaxiwaySign { Position = new FSPoint(47, 8), Heading = 45, Label = "l1A" };

            Assert.True(sign.IsDuplicateOf(new TaxiwaySign { Position = new FSPoint(47, 8), Heading = 45, Label = "l1A" }));
            Assert.False(sign.IsDuplicateOf(new TaxiwaySign { Position = new FSPoint(47, 8), Heading = 45, Label = "l1B" }));
            Assert.False(sign.IsDuplicateOf(new TaxiwaySign { Position = new FSPoint(47.0001, 8), Heading = 45, Label = "l1A" }));
            Assert.False(sign.IsDuplicateOf(new Windsock { Position = new FSPoint(47, 8), Heading = 45 }));
        }

        [Fact]
        public void FenceAndApronVerticesKeepTheirDrawingOrder()
        {
            var apron = new Apron();
            for (int i = 0; i < 4; i++)
            {
                // AddItem appends each vertex, and each corner lies 0.001 degree further north, so
                // the latitudes run from 47.000 to 47.003.
                var corner = (Vertex)apron.AddItem("Vertex");
                corner.Position = new FSPoint(47 + i * 0.001, 8);
            }

            // Inserting at index 2 places the new vertex there, parents it to the apron and gives
            // it latitude 47.002, the same as the corner that was at index 2. The later corners
            // shift up, so the last one, at 47.003, ends at index 4.
            var inserted = (Vertex)apron.InsertItem("Vertex", 2);

            Assert.Equal(5, apron.Items.Count);
            Assert.Same(inserted, apron.Items[2]);
            Assert.Same(apron, inserted.Parent);
            Assert.Equal(47.002, inserted.Position.Latitude.Decimal, 9);
            Assert.Equal(47.003, apron.Items[4].Position.Latitude.Decimal, 9);
        }

        [Fact]
        public void AirportRecordsSurviveTheProjectFile()
        {
            // The path is a random name in the temp folder, deleted in finally whether the test
            // passes or fails.
            string path = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".syritia");
            try
            {
                var file = new SceneryFile();
                var airport = new Airport { ICAO = "LSZH", Parent = file };
                file.Items.Add(airport);
                var runway = new Runway { Parent = airport, Heading = 280 };
                runway.PrimaryLeftVasi.Active = true;
                // Paths refer to points and parkings by Index: PathStart 7 is the hold-short point
                // and PathEnd 0 is the gate parking.
                var points = new SceneryObject { Type = SceneryObjectType.TaxiwayPointCollection, Parent = airport };
                points.Items.Add(new TaxiwayPoint { Index = 7, PointType = TaxiwayPointType.HoldShort, Parent = points });
                var parkings = new TaxiParkingCollection { Parent = airport };
                parkings.Items.Add(new TaxiwayParking { Index = 0, ParkingType = ParkingType.GATE_Heavy, Number = 12, Parent = parkings });
                var paths = new TaxiPathCollection { Parent = airport };
                paths.Items.Add(new TaxiwayPath { PathType = TaxiPathType.Parking, PathStart = 7, PathEnd = 0, Parent = paths });
                var edgeLights = new ApronEdgeLightCollection { Parent = airport };
                var apron = new Apron { Parent = airport };
                apron.AddItem("Vertex");
                // The order of Items fixes the indexes read back below: runway 0, points 1,
                // parkings 2, paths 3, edge lights 4, apron 5 and the blast fence 11.
                airport.Items.AddRange(new SceneryBase[] { runway, points, parkings, paths, edgeLights, apron,
                    new Jetway { ParkingNumber = 12 }, new Start(), new Helipad(), new Tower(), new Windsock(),
                    new Fence(SceneryObjectType.FenceBlast), new TaxiNameCollection() });

                file.Save(path);
                var back = (Airport)SceneryFile.Open(path).Items[0];

                var runwayBack = Assert.IsType<Runway>(back.Items[0]);
                // Heading 280 reads back with the name 28/10, and the VASI set active above is
                // still active.
                Assert.Equal("28/10", runwayBack.RunwayName);
                Assert.True(runwayBack.PrimaryLeftVasi.Active);
                var pathBack = (TaxiwayPath)back.Items[3].Items[0];
                var pointBack = (TaxiwayPoint)back.Items[1].Items[0];
                var parkingBack = (TaxiwayParking)back.Items[2].Items[0];
                // The reread path's start and end match the reread point and parking indexes, so
                // the links survive as index values.
                Assert.Equal(pointBack.Index, pathBack.PathStart);
                Assert.Equal(parkingBack.Index, pathBack.PathEnd);
                Assert.Equal(ParkingType.GATE_Heavy, parkingBack.ParkingType);
                // The ApronEdgeLightCollection comes back with the type ApronLightCollection.
                Assert.Equal(SceneryObjectType.ApronLightCollection, back.Items[4].Type);
                Assert.IsType<Vertex>(Assert.Single(back.Items[5].Items));
                Assert.Equal(SceneryObjectType.FenceBlast, back.Items[11].Type);
            }
            finally
            {
                File.Delete(path);
            }
        }
    }
}
