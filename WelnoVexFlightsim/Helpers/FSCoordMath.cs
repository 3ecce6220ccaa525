using System;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.Flightsim.Helpers
{
    /// <summary>
    /// Local flat-earth maths for the map around the airport: offsets in metres, X eastward and
    /// Y northward, from the metres per degree that CoordMathMethod.KM_PER_DEGREE fixes (the
    /// same figures the map's mouse handlers use). Bearings are in degrees clockwise from north.
    /// </summary>
    public static class FSCoordMath
    {
        private const double MetresPerDegreeLatitude = 111130.55555555556;
        private const double MetresPerDegreeLongitude = 111319.44444444444;

        public static double YOffsetBetweenTwoLatitudes(FSPoint reference, FSPoint point, CoordMathMethod method)
        {
            return (point.Latitude.Decimal - reference.Latitude.Decimal) * MetresPerDegreeLatitude;
        }

        /// <summary>The east offset, scaled at the reference point's latitude.</summary>
        public static double XOffsetBetweenTwoLongitudes(FSPoint reference, FSPoint point, CoordMathMethod method)
        {
            return (point.Longitude.Decimal - reference.Longitude.Decimal) * LongitudeScale(reference.Latitude.Decimal);
        }

        public static double IncrementLatitudeByOffsetY(FSPoint point, double offsetY, CoordMathMethod method)
        {
            return point.Latitude.Decimal + offsetY / MetresPerDegreeLatitude;
        }

        /// <summary>The longitude offsetX metres east of point, scaled at the given latitude.</summary>
        public static double IncrementLongitudeByOffsetX(FSPoint point, double offsetX, double latitude, CoordMathMethod method)
        {
            return point.Longitude.Decimal + offsetX / LongitudeScale(latitude);
        }

        public static FSPoint IncrementCoordinatesByOffsetXY(FSPoint point, PointD offset, CoordMathMethod method)
        {
            return new FSPoint(IncrementLatitudeByOffsetY(point, offset.Y, method),
                               IncrementLongitudeByOffsetX(point, offset.X, point.Latitude.Decimal, method));
        }

        public static double DistanceBetweenPoints(FSPoint from, FSPoint to, CoordMathMethod method)
        {
            double x, y;
            Offsets(from, to, out x, out y);
            return Math.Sqrt(x * x + y * y);
        }

        public static double DistanceBetweenPoints(SceneryBase from, SceneryBase to, CoordMathMethod method)
        {
            return DistanceBetweenPoints(from.Position, to.Position, method);
        }

        public static double BearingBetweenPoints(FSPoint from, FSPoint to, CoordMathMethod method)
        {
            double x, y;
            Offsets(from, to, out x, out y);
            return FSMath.BoxBearing(Math.Atan2(x, y) * 180.0 / Math.PI);
        }

        /// <summary>The point distance metres from start on the given bearing.</summary>
        public static FSPoint TerminalCoordinates(FSPoint start, double distance, double bearing, CoordMathMethod method)
        {
            double b = FSConvert.DegreesToRadians(bearing);
            double latitude = start.Latitude.Decimal + distance * Math.Cos(b) / MetresPerDegreeLatitude;
            double scale = LongitudeScale((start.Latitude.Decimal + latitude) / 2);
            return new FSPoint(latitude, start.Longitude.Decimal + distance * Math.Sin(b) / scale);
        }

        /// <summary>Point turned clockwise by heading degrees around centre.</summary>
        public static FSPoint TerminalCoordinatesByBearingOffset(FSPoint centre, FSPoint point, double heading, CoordMathMethod method)
        {
            return TerminalCoordinates(centre, DistanceBetweenPoints(centre, point, method),
                                       BearingBetweenPoints(centre, point, method) + heading, method);
        }

        private static double LongitudeScale(double latitude)
        {
            return MetresPerDegreeLongitude * Math.Cos(FSConvert.DegreesToRadians(latitude));
        }

        /// <summary>East and north metres from one point to the other, scaled at their mean latitude.</summary>
        private static void Offsets(FSPoint from, FSPoint to, out double x, out double y)
        {
            y = (to.Latitude.Decimal - from.Latitude.Decimal) * MetresPerDegreeLatitude;
            x = (to.Longitude.Decimal - from.Longitude.Decimal) * LongitudeScale((from.Latitude.Decimal + to.Latitude.Decimal) / 2);
        }
    }
}
