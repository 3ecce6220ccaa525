// Stand-in for Piccolo.NET's helpers (UMD.HCIL.Piccolo.Util), written from the editor's calls,
// not from Piccolo's source: the node list, the pick path, the paint context and two geometry
// helpers.
using System;
using System.Collections.Generic;
using System.Drawing;

namespace UMD.HCIL.Piccolo.Util
{
    public class PNodeList : List<PNode> { }

    /// <summary>The nodes under a point, from the camera that was picked through down to the picked node.</summary>
    public class PPickPath
    {
        internal readonly List<PNode> nodes = new List<PNode>();

        internal PPickPath(PCamera camera)
        {
            TopCamera = camera;
        }

        public PCamera TopCamera { get; }

        /// <summary>The topmost node under the point, or the camera when there is none.</summary>
        public PNode PickedNode => nodes[nodes.Count - 1];

        /// <summary>
        /// From canvas pixels to the coordinates of a node: the camera's own ones, or, for a node
        /// that the camera shows, through the view and the node's ancestors.
        /// </summary>
        public PointF CanvasToLocal(PointF canvasPoint, PNode node)
        {
            var point = TopCamera.ParentToLocal(canvasPoint);
            return node == TopCamera ? point : node.GlobalToLocal(TopCamera.viewToGlobal(point));
        }
    }

    public class PPaintContext
    {
        public PPaintContext(Graphics graphics)
        {
            Graphics = graphics;
        }

        public Graphics Graphics { get; }

        /// <summary>Screen pixels per unit of the coordinates being painted in.</summary>
        public float Scale
        {
            get
            {
                using (var m = Graphics.Transform)
                {
                    var e = m.Elements;
                    return (float)Math.Sqrt(Math.Abs(e[0] * e[3] - e[1] * e[2]));
                }
            }
        }
    }

    public static class PUtil
    {
        public static double DistanceBetweenPoints(PointF p1, PointF p2)
        {
            double dx = p2.X - p1.X, dy = p2.Y - p1.Y;
            return Math.Sqrt(dx * dx + dy * dy);
        }

        public static PointF CenterOfRectangle(RectangleF r) => new PointF(r.X + r.Width / 2, r.Y + r.Height / 2);
    }
}
