using System;
using System.Drawing;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.Flightsim.Helpers
{
    /// <summary>
    /// Great-circle maths on lat/lon points (distances in metres, bearings in degrees true,
    /// clockwise from north) and plane maths on map points, whose Y grows southward.
    /// The earth is a sphere on which one minute of arc is one nautical mile (1852 m).
    /// </summary>
    public static class FSMath
    {
        private const double EarthRadius = 1852.0 * 60.0 * 180.0 / Math.PI;

        /// <summary>Brings a bearing into 0 (inclusive) to 360 (exclusive).</summary>
        public static double BoxBearing(double bearing)
        {
            bearing %= 360.0;
            return bearing < 0 ? bearing + 360.0 : bearing;
        }

        public static double Distance(FSPoint from, FSPoint to)
        {
            double lat1 = from.Latitude.Radians, lat2 = to.Latitude.Radians;
            double dLat = lat2 - lat1, dLon = to.Longitude.Radians - from.Longitude.Radians;
            double a = Math.Pow(Math.Sin(dLat / 2), 2) + Math.Cos(lat1) * Math.Cos(lat2) * Math.Pow(Math.Sin(dLon / 2), 2);
            return 2 * EarthRadius * Math.Asin(Math.Min(1.0, Math.Sqrt(a)));
        }

        /// <summary>The initial bearing of the great circle from one point to the other.</summary>
        public static double Bearing(FSPoint from, FSPoint to)
        {
            double lat1 = from.Latitude.Radians, lat2 = to.Latitude.Radians;
            double dLon = to.Longitude.Radians - from.Longitude.Radians;
            double y = Math.Sin(dLon) * Math.Cos(lat2);
            double x = Math.Cos(lat1) * Math.Sin(lat2) - Math.Sin(lat1) * Math.Cos(lat2) * Math.Cos(dLon);
            return BoxBearing(Math.Atan2(y, x) * 180.0 / Math.PI);
        }

        /// <summary>The point reached from start after distance metres on the given bearing.</summary>
        public static FSPoint TerminalCoordinates(FSPoint start, double distance, double bearing)
        {
            double lat1 = start.Latitude.Radians, lon1 = start.Longitude.Radians;
            double d = distance / EarthRadius, b = FSConvert.DegreesToRadians(bearing);
            double lat2 = Math.Asin(Math.Sin(lat1) * Math.Cos(d) + Math.Cos(lat1) * Math.Sin(d) * Math.Cos(b));
            double lon2 = lon1 + Math.Atan2(Math.Sin(b) * Math.Sin(d) * Math.Cos(lat1), Math.Cos(d) - Math.Sin(lat1) * Math.Sin(lat2));
            return new FSPoint(lat2 * 180.0 / Math.PI, (lon2 * 180.0 / Math.PI + 540.0) % 360.0 - 180.0);
        }

        /// <summary>
        /// The angle at vertex from the direction of first to the direction of second, in degrees
        /// from -180 to 180, positive clockwise.
        /// </summary>
        public static double AngleBetweenVectors(FSPoint first, FSPoint vertex, FSPoint second)
        {
            double angle = BoxBearing(Bearing(vertex, second) - Bearing(vertex, first));
            return angle > 180.0 ? angle - 360.0 : angle;
        }

        /// <summary>Whether point lies inside the polygon whose corners are given in order.</summary>
        public static bool PointInsidePoly(FSPoint point, FSPoint[] polygon)
        {
            bool inside = false;
            double x = point.Longitude.Decimal, y = point.Latitude.Decimal;
            for (int i = 0, j = polygon.Length - 1; i < polygon.Length; j = i++)
            {
                double xi = polygon[i].Longitude.Decimal, yi = polygon[i].Latitude.Decimal;
                double xj = polygon[j].Longitude.Decimal, yj = polygon[j].Latitude.Decimal;
                if ((yi > y) != (yj > y) && x < (xj - xi) * (y - yi) / (yj - yi) + xi) inside = !inside;
            }
            return inside;
        }

        /// <summary>The map point reached from start after distance on the given bearing.</summary>
        public static PointF TerminalPoint(PointF start, double distance, double bearing)
        {
            double b = FSConvert.DegreesToRadians(bearing);
            return new PointF((float)(start.X + distance * Math.Sin(b)), (float)(start.Y - distance * Math.Cos(b)));
        }

        /// <summary>
        /// The turn that brings a map node's local Y axis (pointing south) onto the direction
        /// from start to end: the bearing from end back to start.
        /// </summary>
        public static double BearingBetweenPoints2D(PointF start, PointF end)
        {
            return BoxBearing(Math.Atan2(start.X - end.X, end.Y - start.Y) * 180.0 / Math.PI);
        }

        /// <summary>
        /// Whether the segments a1-a2 and b1-b2 cross; if they do, intersection is set to the
        /// crossing point.
        /// </summary>
        public static bool LinesIntersect(PointF a1, PointF a2, PointF b1, PointF b2, ref PointF intersection)
        {
            double dax = a2.X - a1.X, day = a2.Y - a1.Y, dbx = b2.X - b1.X, dby = b2.Y - b1.Y;
            double denominator = dax * dby - day * dbx;
            if (denominator == 0) return false;
            double t = ((b1.X - a1.X) * dby - (b1.Y - a1.Y) * dbx) / denominator;
            double u = ((b1.X - a1.X) * day - (b1.Y - a1.Y) * dax) / denominator;
            if (t < 0 || t > 1 || u < 0 || u > 1) return false;
            intersection = new PointF((float)(a1.X + t * dax), (float)(a1.Y + t * day));
            return true;
        }
    }
}
