/*
 * Converts between geographic positions and planar X/Y offsets measured from G.ReferencePoint.
 * There are overloads for bare FSPoints and for scenery objects, which use their Position. The
 * forward methods return the longitude offset as X and the latitude offset with its sign flipped
 * as Y. The inverse methods remove G.ReferenceOffset and undo that flip before stepping from the
 * reference point.
 */
using System;
using WelnoVex.Flightsim.Types;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using PointF = System.Drawing.PointF;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    public static class CoordinateTransforms
    {
        #region FSPoint methods

        /// <summary>
        /// X and Y are computed independently, one from longitude and one from latitude.
        /// </summary>
        public static PointF CoordinatesToOffsetXY(FSPoint point, CoordMathMethod method)
        {
            PointF offset = new PointF();
            offset.X = LongitudeToOffsetX(point, method);
            offset.Y = LatitudeToOffsetY(point, method);
            return offset;
        }

        public static float LatitudeToOffsetY(FSPoint point, CoordMathMethod method)
        {
            // The latitude-based offset is negated before it is used as Y.
            return (float)FSCoordMath.YOffsetBetweenTwoLatitudes(G.ReferencePoint, point, FSEnvironment.CoordMathMethod) * -1; // we can get away with this because we know the referencepoint
        }

        public static float LongitudeToOffsetX(FSPoint point, CoordMathMethod method)
        {
            return (float)FSCoordMath.XOffsetBetweenTwoLongitudes(G.ReferencePoint, point, method); // we can get away with this because we know the referencepoint
        }
        #endregion

        #region SceneryBase methods

        public static PointF CoordinatesToOffsetXY(SceneryBase point, CoordMathMethod method)
        {
            PointF offset = new PointF();
            offset.X = LongitudeToOffsetX(point, method);
            offset.Y = LatitudeToOffsetY(point, method);
            return offset;
        }

        public static float LatitudeToOffsetY(SceneryBase point, CoordMathMethod method)
        {
            return (float)FSCoordMath.YOffsetBetweenTwoLatitudes(G.ReferencePoint, point.Position, FSEnvironment.CoordMathMethod) * -1; // we can get away with this because we know the referencepoint
        }

        public static float LongitudeToOffsetX(SceneryBase point, CoordMathMethod method)
        {
            return (float)FSCoordMath.XOffsetBetweenTwoLongitudes(G.ReferencePoint, point.Position, method); // we can get away with this because we know the referencepoint
        }
        #endregion

        #region misc methods

        public static double OffsetXToLongitude(float offsetX, CoordMathMethod method)
        {
            // G.ReferenceOffset.X is subtracted first, so an offsetX equal to it maps back to the
            // reference longitude.
            return FSCoordMath.IncrementLongitudeByOffsetX(G.ReferencePoint, offsetX - G.ReferenceOffset.X, G.ReferencePoint.Latitude.Decimal, method);
        }

        public static double OffsetYToLatitude(float offsetY, CoordMathMethod method)
        {
            // Reversed order undoes the Y sign flip: an offsetY of G.ReferenceOffset.Y - 50 steps
            // the latitude by +50.
            return FSCoordMath.IncrementLatitudeByOffsetY(G.ReferencePoint, G.ReferenceOffset.Y - offsetY, method);
        }

        /// <summary>
        /// FSPoint is built latitude first, so Y is converted before X.
        /// </summary>
        public static FSPoint OffsetXYtoCoordinates(PointF offset, CoordMathMethod method)
        {
            // offset.x is a longitude and offset.Y is a latitude
            return new FSPoint(OffsetYToLatitude(offset.Y, method), OffsetXToLongitude(offset.X, method));
        }

        #endregion

    }
}
