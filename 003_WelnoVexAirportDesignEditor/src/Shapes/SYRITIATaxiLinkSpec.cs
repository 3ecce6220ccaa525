using System;
using System.Drawing;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    /// <summary>
    /// One taxi link as seen from a junction node at the origin: Heading is its bearing away from
    /// the node; the edges run half the link's width to its left (Heading - 90) and right
    /// (Heading + 90), as long as the link on either side of the node so that they meet the next
    /// link's edges in front of or behind the node. Specs sort by heading, clockwise round the node.
    /// </summary>
    public class SYRITIATaxiLinkSpec : IComparable<SYRITIATaxiLinkSpec>
    {
        /// <summary>A segment whose ends may be moved.</summary>
        public class Line
        {
            public PointF Start;
            public PointF End;
        }

        public SYRITIATaxiLinkSpec() { }

        public SYRITIATaxiLinkSpec(TaxiwayPath path, double heading)
        {
            Path = path;
            Heading = heading;
            halfWidth = path.Width / 2;
            if (DefinedUnits.Dimension == DimensionUnits.Feet) halfWidth /= 3.28084;
            reach = Math.Max(SyritiaPath?.Length ?? 0, halfWidth * 4);
            LinkEndLine = new Line { Start = LeftReferencePoint, End = RightReferencePoint };
        }

        private readonly double halfWidth, reach;

        public TaxiwayPath Path { get; }

        public double Heading { get; set; }

        public SYRITIATaxipath SyritiaPath => Path?.Tag as SYRITIATaxipath;

        /// <summary>The edges follow Heading, so a list turned to one link's heading gives them in that frame.</summary>
        public Line LeftEdge => edge(-90);

        public Line RightEdge => edge(90);

        /// <summary>Where the link's own surface ends across its width, left to right; the junction moves its ends.</summary>
        public Line LinkEndLine { get; }

        public PointF LeftReferencePoint => side(0, -90);

        public PointF RightReferencePoint => side(0, 90);

        /// <summary>The centre line's point where the junction's centre curve starts.</summary>
        public PointF CenterSetback => FSMath.TerminalPoint(PointF.Empty, halfWidth * 2, Heading);

        public PointF LeftBackPoint(PointF intersect, bool isStraightThru, bool turningTight)
        {
            return side(backDistance(intersect, isStraightThru, turningTight), -90);
        }

        public PointF RightBackPoint(PointF intersect, bool isStraightThru, bool turningTight)
        {
            return side(backDistance(intersect, isStraightThru, turningTight), 90);
        }

        public int CompareTo(SYRITIATaxiLinkSpec other)
        {
            return Heading.CompareTo(other.Heading);
        }

        /// <summary>
        /// How far along the link a fillet starts: past the edges' intersection by half the width
        /// (a whole width on a tight turn), but no further than the link's length, or half of it
        /// when the far node is a junction of its own.
        /// </summary>
        private double backDistance(PointF intersect, bool isStraightThru, bool turningTight)
        {
            double b = Heading * Math.PI / 180;
            double along = intersect.X * Math.Sin(b) - intersect.Y * Math.Cos(b);
            double back = along + halfWidth * (turningTight ? 2 : 1);
            double length = SyritiaPath?.Length ?? back;
            return Math.Min(back, isStraightThru ? length : length / 2);
        }

        private PointF side(double along, double turn)
        {
            return FSMath.TerminalPoint(FSMath.TerminalPoint(PointF.Empty, along, Heading), halfWidth, FSMath.BoxBearing(Heading + turn));
        }

        private Line edge(double turn)
        {
            return new Line { Start = side(-reach, turn), End = side(reach, turn) };
        }
    }
}
