using System;
using System.Drawing;

using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Types;

using UMD.HCIL.Piccolo.Util;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    /// <summary>
    /// SYRITIAEdge class. Creation date: (8/19/2008 11:32:23 PM)
    /// </summary>
    [Serializable]
    public class SYRITIAEdge : SYRITIAShapeBase
    {
        #region Private Fields

        /// <summary>
        /// Edge of a polygon between two vertex shapes. Its scenery object is a bare SceneryBase
        /// that only carries the Tag back to this edge.
        /// </summary>
        private SYRITIAVertex end;
        private SYRITIAVertex start;

        #endregion

        #region Constructors

        /// <summary>
        /// SYRITIAEdge constructor. Creation date: (8/19/2008 11:32:23 PM)
        /// </summary>
        /// <param name="pStart">Start SYRITIAVertex</param>
        /// <param name="pEnd">End SYRITIAVertex</param>
        /// <param name="pParent">The parent SYRITIAShape item</param>
        public SYRITIAEdge(SYRITIAVertex pStart, SYRITIAVertex pEnd, SYRITIAShapeBase pParent)
        {
            start = pStart;
            sceneryObject = new SceneryBase { Tag = this };
            End = pEnd;
            parent = pParent;

            Pickable = true;
            isDraggable = false;
            shapeType = ShapeType.Edge;

            displayName = "Add Vertex";

            G.Layers.AssignLayer(this);
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Name method
        /// </summary>
        public override string Name()
        {
            var ret = string.Empty;

            if (parent != null)
            {
                ret = parent.Name() + ret;
                // The Ctrl+Click hint appears only when the parent's scenery object has
                // LockStatus.Unlocked.
                if (parent.SceneryObject.LockStatus == LockStatus.Unlocked)
                {
                    ret += "\r\nCtrl+Click to Add Vertex";
                }
            }
            return ret;
        } //Name()

        /// <summary>
        /// Draw method
        /// </summary>
        /// <param name="drawType"></param>
        public override void Draw(DrawType drawType)
        {
             base.Draw(drawType);

             switch (drawType)
             {

                case DrawType.Normal:

                    // Draw Line based on center of Vertices
                    var s = PUtil.CenterOfRectangle(start.FullBounds);
                    // The line runs between the vertex centres as they sit on screen, so this Draw
                    // has to be called again whenever a vertex moves.
                    var e = PUtil.CenterOfRectangle(End.FullBounds);

                    Reset();
                    AddLine(s.X, s.Y, e.X, e.Y);
                    // The line width follows G.VertexSize; for example, a vertex size of 8 gives a
                    // 4-unit line.
                    Pen = new Pen(Brushes.Orange, G.VertexSize / 2);
                    Repaint();
                    break;
                case DrawType.Selected:

                    // Draw Line based on center of Vertices
                    var st = PUtil.CenterOfRectangle(start.FullBounds);
                    var en = PUtil.CenterOfRectangle(End.FullBounds);
                    Reset();
                    AddLine(st.X, st.Y, en.X, en.Y);
                    Pen = new Pen(Brushes.MediumOrchid, G.VertexSize / 2);
                    Repaint();
                    break;

                case DrawType.Hidden:
                    break;
             }
        }

        /// <summary>
        /// Projects a click onto the line from Start to End. With an angle of 60° at Start and a
        /// click 100 m from Start, the new point is cos 60° × 100 = 50 m from Start along the
        /// bearing to End.
        /// </summary>
        public FSPoint InLineInsertedVertex(FSPoint tempInsertionPoint)
        {
            //calculate the terminal location of a vertex that would be inserted between the start
            //and end SYRITIAVertex coordinates

            //1. calc the angle beteen end-start-insertionpoint
            var yawDelta = FSMath.AngleBetweenVectors(End.SceneryObject.Position, Start.SceneryObject.Position, tempInsertionPoint); //This returns the yaw in degrees

            //2. calc the distance start-insertion
            var d0 = FSCoordMath.DistanceBetweenPoints(tempInsertionPoint, Start.SceneryObject.Position, FSEnvironment.CoordMathMethod);

            //3. calc the parrallel distance between start and inserted
            var pd = Math.Cos(FSConvert.DegreesToRadians(yawDelta)) * d0;

            //4. calc the bearing from start-end
            var brng = FSCoordMath.BearingBetweenPoints(Start.SceneryObject.Position, End.SceneryObject.Position, FSEnvironment.CoordMathMethod);

            return FSCoordMath.TerminalCoordinates(Start.SceneryObject.Position, pd, brng, FSEnvironment.CoordMathMethod);
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// End property
        /// </summary>
        public SYRITIAVertex End { get { return end; } set { end = value; } }

        /// <summary>
        /// Start property
        /// </summary>
        public SYRITIAVertex Start { get { return start; } set { start = value; } }

        /// <summary>
        /// StartIndex property
        /// </summary>
        public int StartIndex
        {
            get
            {
                // These index properties assume both endpoints wrap Vertex scenery objects; any
                // other type makes the cast throw.
                var v = (Vertex)(start.SceneryObject);
                return v.Index;
            }
        }

        /// <summary>
        /// EndIndex property
        /// </summary>
        public int EndIndex
        {
            get
            {
                var v = (Vertex)(End.SceneryObject);
                return v.Index;
            }
        }

        /// <summary>
        /// Length property
        /// </summary>
        public double Length
        {
            get
            {
                var s = (Vertex)start.SceneryObject;
                var e = (Vertex)End.SceneryObject;
                // Geodesic distance computed with the globally chosen coordinate method, not a
                // screen length.
                return FSCoordMath.DistanceBetweenPoints(s, e, FSEnvironment.CoordMathMethod);
            }
        }

        #endregion
    }
}
