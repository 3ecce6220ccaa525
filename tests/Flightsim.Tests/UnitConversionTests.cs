/*
 * Checks the FSPoint coordinate type in its packed integer form and in its printed text. The print
 * test changes the shared DefinedUnits.Coordinates setting and restores it in a finally block, so
 * later tests see the setting they started with.
 */
using System;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Types;
using Xunit;

namespace Flightsim.Tests
{
    public class UnitConversionTests
    {
        [Fact]
        public void BglPackedCoordinatesConvertBothWays()
        {
            // Latitude counts 2 * 0x10000000 units from the north pole to the south pole,
            // longitude 3 * 0x10000000 units eastward from 180 degrees west.
            var point = new FSPoint(0, 0);
            // Latitude 0 lies halfway between the poles, 0x10000000 of 0x20000000 units. Longitude
            // 0 lies 180 degrees east of 180 west, 1.5 * 0x10000000 = 0x18000000.
            Assert.Equal(0x10000000, point.Latitude.Bgl);
            Assert.Equal(0x18000000, point.Longitude.Bgl);
            point.Latitude.Bgl = 0;
            // 0x08000000 is half of the 0x10000000 units that make 120 degrees, so it is 60
            // degrees east of 180 west, which is -120.
            point.Longitude.Bgl = 0x08000000;
            Assert.Equal(90, point.Latitude.Decimal, 12);
            Assert.Equal(-120, point.Longitude.Decimal, 12);

            point = new FSPoint(-33.946111, 151.177222);
            var copy = new FSPoint { Latitude = { Bgl = point.Latitude.Bgl }, Longitude = { Bgl = point.Longitude.Bgl } };
            // The comparison uses six places because packed units are whole numbers: one latitude
            // unit is 180 / 0x20000000, about 0.00000034 degrees.
            Assert.Equal(point.Latitude.Decimal, copy.Latitude.Decimal, 6);
            Assert.Equal(point.Longitude.Decimal, copy.Longitude.Decimal, 6);
        }

        [Fact]
        public void CoordinatesPrintInTheChosenFormat()
        {
            var point = new FSPoint(47.2583333333, -122.5091666667);
            CoordinateUnits saved = DefinedUnits.Coordinates;
            try
            {
                DefinedUnits.Coordinates = CoordinateUnits.Decimal;
                // Decimal prints six places after the point, with the hemisphere letter in front.
                Assert.Equal("N47.258333°", point.Latitude.Value);
                DefinedUnits.Coordinates = CoordinateUnits.DegMin;
                // 0.2583333 degrees times 60 gives 15.5 minutes. The longitude's 0.5091667 gives
                // 30.55 minutes, with W for the negative sign.
                Assert.Equal("N47° 15.5000'", point.Latitude.Value);
                Assert.Equal("W122° 30.5500'", point.Longitude.Value);
                DefinedUnits.Coordinates = CoordinateUnits.DegMinSec;
                // The 15.5 minutes split into 15 minutes and 0.5 * 60 = 30 seconds.
                Assert.Equal("N47° 15' 30.00\"", point.Latitude.Value);
                // Seconds that round up to 60 carry into the minutes and degrees.
                Assert.Equal("S10° 0' 0.00\"", new FSPoint(-9.9999999, 0).Latitude.Value);
            }
            finally
            {
                DefinedUnits.Coordinates = saved;
            }
        }
    }
}
