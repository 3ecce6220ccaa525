/*
 * Checks the coordinate maths the scenery code uses in two forms. FSMath works on a sphere, with
 * distances in metres and bearings in degrees clockwise from north, while FSCoordMath uses the
 * flat KM_PER_DEGREE method; both are checked alongside the 2D map helpers, where Y grows
 * downwards. Most checks go out and back, offsetting a point by a distance and bearing and then
 * measuring it again, so they tie the functions to each other as well as to fixed numbers.
 */
using System.Drawing;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Types;
using Xunit;

namespace Flightsim.Tests
{
    public class CoordinateMathTests
    {
        /// <summary>
        /// Short name for the flat method that every FSCoordMath call in this file passes.
        /// </summary>
        private const CoordMathMethod Flat = CoordMathMethod.KM_PER_DEGREE;

        [Fact]
        public void GreatCircleDistanceAndBearingMatchTheNauticalMile()
        {
            // One degree of arc is 60 nautical miles of 1852 m.
            Assert.Equal(111120, FSMath.Distance(new FSPoint(47, 8), new FSPoint(48, 8)), 3);
            // Due north gives a bearing of 0, and due east along the equator gives 90.
            Assert.Equal(0, FSMath.Bearing(new FSPoint(47, 8), new FSPoint(48, 8)), 6);
            Assert.Equal(90, FSMath.Bearing(new FSPoint(0, 0), new FSPoint(0, 1)), 6);
            // Across the date line the short way round is west.
            Assert.Equal(270, FSMath.Bearing(new FSPoint(0, -179.5), new FSPoint(0, 179.5)), 6);
            // Both longitudes lie 0.5 degree from the date line, so the short path spans 1 degree,
            // 111120 m, not 359 degrees.
            Assert.Equal(111120, FSMath.Distance(new FSPoint(0, -179.5), new FSPoint(0, 179.5)), 3);
        }

        [Fact]
        public void GreatCircleOffsetLandsWhereDistanceAndBearingSay()
        {
            // On the equator, 111120 m due east from 0,0 is exactly one degree of longitude.
            FSPoint east = FSMath.TerminalCoordinates(new FSPoint(0, 0), 111120, 90);
            Assert.Equal(0, east.Latitude.Decimal, 9);
            Assert.Equal(1, east.Longitude.Decimal, 9);

            var start = new FSPoint(51.47, -0.45);
            // A 5000 m offset on bearing 237 measures back to the same distance and bearing to six
            // places.
            FSPoint end = FSMath.TerminalCoordinates(start, 5000, 237);
            Assert.Equal(5000, FSMath.Distance(start, end), 6);
            Assert.Equal(237, FSMath.Bearing(start, end), 6);
            // Crossing the date line wraps the longitude.
            Assert.Equal(-179.5, FSMath.TerminalCoordinates(new FSPoint(0, 179.5), 111120, 90).Longitude.Decimal, 9);
        }

        [Fact]
        public void BearingsAndAnglesAreBoxedAndSigned()
        {
            // BoxBearing brings any angle into the range from 0 up to but not including 360: -10
            // becomes 350, 370 becomes 10, and 360 becomes 0.
            Assert.Equal(350, FSMath.BoxBearing(-10));
            Assert.Equal(10, FSMath.BoxBearing(370));
            Assert.Equal(0, FSMath.BoxBearing(360));
            var vertex = new FSPoint(0, 0);
            // Turning from the north vector to the east vector about the vertex gives +90, and the
            // reverse turn gives -90, so clockwise turns are positive.
            Assert.Equal(90, FSMath.AngleBetweenVectors(new FSPoint(0.01, 0), vertex, new FSPoint(0, 0.01)), 6);
            Assert.Equal(-90, FSMath.AngleBetweenVectors(new FSPoint(0, 0.01), vertex, new FSPoint(0.01, 0)), 6);
        }

        [Fact]
        public void PointInsidePolygon()
        {
            // The corners go in order around the unit square; a point above it and a point to its
            // right both fall outside.
            var square = new[] { new FSPoint(0, 0), new FSPoint(0, 1), new FSPoint(1, 1), new FSPoint(1, 0) };
            Assert.True(FSMath.PointInsidePoly(new FSPoint(0.5, 0.5), square));
            Assert.False(FSMath.PointInsidePoly(new FSPoint(0.5, 1.5), square));
            Assert.False(FSMath.PointInsidePoly(new FSPoint(1.5, 0.5), square));
        }

        [Fact]
        public void MapPointsHaveYGrowingSouth()
        {
            // TerminalPoint moves along the map axes: 5 units at 0 degrees lowers Y from 10 to 5,
            // and 5 units at 90 degrees raises X to 15.
            PointF north = FSMath.TerminalPoint(new PointF(10, 10), 5, 0);
            Assert.Equal(new PointF(10, 5), north);
            PointF east = FSMath.TerminalPoint(new PointF(10, 10), 5, 90);
            Assert.Equal(15, east.X, 4);
            Assert.Equal(10, east.Y, 4);
            // The turn that points a node's local Y axis (south) at the end node: none when the
            // end lies south, 180 when it lies north, 270 when it lies east.
            Assert.Equal(0, FSMath.BearingBetweenPoints2D(new PointF(0, 0), new PointF(0, 10)), 6);
            Assert.Equal(180, FSMath.BearingBetweenPoints2D(new PointF(0, 0), new PointF(0, -10)), 6);
            Assert.Equal(270, FSMath.BearingBetweenPoints2D(new PointF(0, 0), new PointF(10, 0)), 6);
        }

        [Fact]
        public void SegmentsIntersectOnlyWhereTheyCross()
        {
            var at = PointF.Empty;
            // The diagonals of the 10 by 10 square cross at 5,5, and that point is written back
            // through the ref argument.
            Assert.True(FSMath.LinesIntersect(new PointF(0, 0), new PointF(10, 10), new PointF(0, 10), new PointF(10, 0), ref at));
            Assert.Equal(new PointF(5, 5), at);
            at = PointF.Empty;
            // The first segment stops at 1,1, short of the other line, so it doesn't count;
            // parallel segments don't either, and the intersection point is still Empty after both
            // calls.
            Assert.False(FSMath.LinesIntersect(new PointF(0, 0), new PointF(1, 1), new PointF(0, 10), new PointF(10, 0), ref at));
            Assert.False(FSMath.LinesIntersect(new PointF(0, 0), new PointF(10, 0), new PointF(0, 1), new PointF(10, 1), ref at));
            Assert.Equal(PointF.Empty, at);
        }

        [Fact]
        public void FlatDistanceAndBearingUseMetresPerDegree()
        {
            // 0.01 degree of latitude is 1111.3056 m; at 60 degrees north 0.01 degree of
            // longitude is half of 1113.1944 m.
            Assert.Equal(1111.3055556, FSCoordMath.DistanceBetweenPoints(new FSPoint(60, 5), new FSPoint(60.01, 5), Flat), 6);
            Assert.Equal(556.5972222, FSCoordMath.DistanceBetweenPoints(new FSPoint(60, 5), new FSPoint(60, 5.01), Flat), 6);
            // A move in longitude only gives a bearing of exactly 90.
            Assert.Equal(90, FSCoordMath.BearingBetweenPoints(new FSPoint(60, 5), new FSPoint(60, 5.01), Flat), 6);
        }

        [Fact]
        public void FlatOffsetsAndRotationGoBackAndForth()
        {
            var centre = new FSPoint(47.45, 8.56);
            // A 750 m offset on 30 degrees measures back from the centre to the same distance and
            // bearing to six places.
            FSPoint p = FSCoordMath.TerminalCoordinates(centre, 750, 30, Flat);
            Assert.Equal(750, FSCoordMath.DistanceBetweenPoints(centre, p, Flat), 6);
            Assert.Equal(30, FSCoordMath.BearingBetweenPoints(centre, p, Flat), 6);

            // Turning p by 90 degrees about the centre keeps the 750 m radius and adds 90 to the
            // bearing, giving 120.
            FSPoint turned = FSCoordMath.TerminalCoordinatesByBearingOffset(centre, p, 90, Flat);
            Assert.Equal(750, FSCoordMath.DistanceBetweenPoints(centre, turned, Flat), 6);
            Assert.Equal(120, FSCoordMath.BearingBetweenPoints(centre, turned, Flat), 6);

            // The map turns a point into metres east and north of the reference and back.
            double x = FSCoordMath.XOffsetBetweenTwoLongitudes(centre, p, Flat);
            double y = FSCoordMath.YOffsetBetweenTwoLatitudes(centre, p, Flat);
            // The latitude step needs only y, but the longitude step also takes the reference
            // latitude, because a degree of longitude shrinks away from the equator.
            Assert.Equal(p.Latitude.Decimal, FSCoordMath.IncrementLatitudeByOffsetY(centre, y, Flat), 12);
            Assert.Equal(p.Longitude.Decimal, FSCoordMath.IncrementLongitudeByOffsetX(centre, x, centre.Latitude.Decimal, Flat), 12);
            FSPoint back = FSCoordMath.IncrementCoordinatesByOffsetXY(centre, new PointD { X = x, Y = y }, Flat);
            Assert.Equal(p.Latitude.Decimal, back.Latitude.Decimal, 12);
            Assert.Equal(p.Longitude.Decimal, back.Longitude.Decimal, 12);
        }
    }
}
