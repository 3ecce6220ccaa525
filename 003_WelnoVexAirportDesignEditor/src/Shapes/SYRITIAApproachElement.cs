using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Util;
using UMD.HCIL.PiccoloX.Handles;
using UMD.HCIL.PiccoloX.Util;


namespace WelnoVex.AirportDesignEditor.Shapes
{
    /// <summary>
    /// Canvas node for an approach leg or DME arc; it cannot be dragged and has no draw properties.
    /// </summary>
    [Serializable]
    public class SYRITIAApproachElement : SYRITIAShapeBase
    {
        private double alpha;
        private double length;
        private FSPoint end;
        private FSPoint start;
        /// <summary>
        /// Leg-type codes grouped by how each would be drawn, separated by hyphens.
        /// </summary>
        private string lineDraw = "TF-DF-CF-";
        private string noDraw = "IF-";
        private string shapeDraw = "PI-HF-HA-HM-";
        private string arcDraw = "RF";
        private string calcLineDraw = "CA-FA-FC-VA";
        private string unknownDraw = "CI-CD-FD-VI-FM-VR-AF-VD-VM-CR";

        public SYRITIAApproachElement()
        {
        }

        public SYRITIAApproachElement(SceneryBase approachElement, FSPoint startPosition)
        {
            sceneryObject = approachElement;
            approachElement.Tag = this;
            start = startPosition;
            drawn = false;
            IsDraggable = false;
            hasDrawProperties = false;
            shapeType = ShapeType.ApproachElement;
        }

        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);
            // DME arcs are drawn apart from all other legs; anything else is cast to Leg, so a
            // non-Leg object of another type would fail the cast.
            if (sceneryObject.Type == SceneryObjectType.DmeArc)
                drawDmeArc();
            else
                drawLeg();
        }

        /// <summary>
        /// Draws the leg in its layer's coordinates (metres from G.ReferencePoint, Y south) from
        /// start, the end of the leg before it, as its type says. Distances are in nautical
        /// miles, a time in minutes at 3 NM a minute; a magnetic course is turned true with
        /// the airport's variation. A leg whose fix is not found draws nothing.
        /// </summary>
        private void drawLeg()
        {
            Leg leg = (Leg) sceneryObject;
            string code = leg.LegType.ToString();
            Airport airport = airportOf(leg);
            if (airport == null || noDraw.Contains(code)) return;
            end = U.GetFixPosition(airport, leg);
            alpha = FSMath.BoxBearing(leg.CourseType == CourseType.True ? leg.Course : leg.Course - SYRITIAEnvironment.AirportMagVar);
            length = (leg.LegBasis == LegBasis.TIME ? leg.Time * 3 : leg.Distance) * 1852;
            setPen();
            PointF from = point(start), to = point(end);
            if (shapeDraw.Contains(code))
            {
                if (!found(end)) return;
                // A racetrack on the fix's side of the turn: inbound on the course, half as wide as long.
                double side = leg.TurnDirection == TurnDirection.L ? -1 : 1, across = alpha + 90 * side;
                float len = (float) (length > 0 ? length : 1852), w = len / 2;
                PointF back = FSMath.TerminalPoint(to, len, alpha + 180);
                PointF to2 = FSMath.TerminalPoint(to, w, across), back2 = FSMath.TerminalPoint(back, w, across);
                AddLine(back.X, back.Y, to.X, to.Y);
                AddLine(to2.X, to2.Y, back2.X, back2.Y);
                arc(FSMath.TerminalPoint(to, w / 2, across), w / 2, across + 180, 180 * side);
                arc(FSMath.TerminalPoint(back, w / 2, across), w / 2, across, 180 * side);
            }
            else if (arcDraw.Contains(code))
            {
                // The arc's centre is the leg's recommended fix; it ends at the leg's fix.
                FSPoint centre = U.GetFixPosition(airport, leg.RecommendedIdent);
                if (found(centre) && found(start) && found(end)) arcThrough(point(centre), from, to, leg.TurnDirection);
            }
            else if (lineDraw.Contains(code) || !(length > 0))
            {
                if (found(start) && found(end)) AddLine(from.X, from.Y, to.X, to.Y);
            }
            else if (found(start))
            {
                // The calculated and other kinds: along the course for the leg's length.
                to = FSMath.TerminalPoint(from, length, alpha);
                end = CoordinateTransforms.OffsetXYtoCoordinates(to, FSEnvironment.CoordMathMethod);
                AddLine(from.X, from.Y, to.X, to.Y);
            }
        }

        /// <summary>An arc at Distance NM round the DME Ident, from start's radial to Radial (magnetic).</summary>
        private void drawDmeArc()
        {
            DMEArc dmeArc = (DMEArc) sceneryObject;
            Airport airport = airportOf(dmeArc);
            if (airport == null) return;
            FSPoint centre = U.GetFixPosition(airport, dmeArc.Ident);
            if (!found(centre) || !found(start) || !(dmeArc.Distance > 0)) return;
            alpha = FSMath.BoxBearing(dmeArc.Radial - SYRITIAEnvironment.AirportMagVar);
            length = dmeArc.Distance * 1852;
            PointF c = point(centre), to = FSMath.TerminalPoint(c, length, alpha);
            end = CoordinateTransforms.OffsetXYtoCoordinates(to, FSEnvironment.CoordMathMethod);
            setPen();
            arcThrough(c, FSMath.TerminalPoint(c, length, bearing(c, point(start))), to, dmeArc.TurnDirection);
        }

        private void setPen()
        {
            Brush = null;
            Pen = new Pen(selected ? DrawingHelper.SelectedUnlockedItemBrush : Brushes.Magenta, 0);
        }

        private static Airport airportOf(SceneryBase item)
        {
            while (item != null && !(item is Airport)) item = item.Parent;
            return (Airport) item;
        }

        /// <summary>GetFixPosition answers 0,0 for a fix it does not find.</summary>
        private static bool found(FSPoint p)
        {
            return p != null && (p.Latitude.Decimal != 0 || p.Longitude.Decimal != 0);
        }

        private static PointF point(FSPoint p)
        {
            return CoordinateTransforms.CoordinatesToOffsetXY(p, FSEnvironment.CoordMathMethod);
        }

        private static double bearing(PointF from, PointF to)
        {
            return FSMath.BoxBearing(Math.Atan2(to.X - from.X, from.Y - to.Y) * 180 / Math.PI);
        }

        /// <summary>The arc round c from a's bearing to b's: clockwise for R, anticlockwise for L, else the shorter way.</summary>
        private void arcThrough(PointF c, PointF a, PointF b, TurnDirection turn)
        {
            double b0 = bearing(c, a), sweep = FSMath.BoxBearing(bearing(c, b) - b0);
            if (turn == TurnDirection.L || (turn != TurnDirection.R && sweep > 180)) sweep -= 360;
            float r = (float) Math.Sqrt((b.X - c.X) * (b.X - c.X) + (b.Y - c.Y) * (b.Y - c.Y));
            arc(c, r, b0, sweep);
        }

        /// <summary>An arc of radius r round c, from a bearing (clockwise from north) through sweep degrees.</summary>
        private void arc(PointF c, float r, double fromBearing, double sweep)
        {
            AddArc(c.X - r, c.Y - r, 2 * r, 2 * r, (float) (fromBearing - 90), (float) sweep);
        }


        public override string Name()
        {
            // An empty name is returned for both Name and ShortName.
            return string.Empty;
        }

        public override string ShortName()
        {
            return string.Empty;
        }
    }
}
