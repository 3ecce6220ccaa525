// Stand-in for Piccolo.NET (UMD.HCIL.Piccolo), the 2D scene graph the editor's map draws with:
// PNode, PLayer and PRoot. Written from the editor's calls, not from Piccolo's source. A node has
// children, a transform (offset, rotation and scale, angles in degrees), local bounds, a brush,
// visibility and pickability; it paints itself and its children with GDI+ through its transform,
// and any change asks the canvases showing it to repaint.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using UMD.HCIL.Piccolo.Event;
using UMD.HCIL.Piccolo.Util;

namespace UMD.HCIL.Piccolo
{
    public class PNode
    {
        private PNode owner;
        internal readonly List<PNode> children = new List<PNode>();
        internal List<PBasicInputEventHandler> listeners;
        private Matrix matrix = new Matrix();
        private RectangleF bounds;
        private Brush brush;
        private bool visible = true, pickable = true, childrenPickable = true;

        public object Tag { get; set; }

        public PNode Parent => owner;

        #region Children

        /// <summary>Adds the child last, so it paints on top; a child of another node moves here.</summary>
        public void AddChild(PNode child)
        {
            child.owner?.RemoveChild(child);
            children.Add(child);
            child.owner = this;
            InvalidatePaint();
        }

        public void RemoveChild(PNode child)
        {
            if (!children.Remove(child)) return;
            child.owner = null;
            InvalidatePaint();
        }

        public void RemoveAllChildren()
        {
            foreach (var child in children) child.owner = null;
            children.Clear();
            InvalidatePaint();
        }

        public void MoveToFront()
        {
            if (owner == null) return;
            owner.children.Remove(this);
            owner.children.Add(this);
            InvalidatePaint();
        }

        public void MoveToBack()
        {
            if (owner == null) return;
            owner.children.Remove(this);
            owner.children.Insert(0, this);
            InvalidatePaint();
        }

        /// <summary>This node and all its descendants.</summary>
        public PNodeList AllNodes
        {
            get
            {
                var list = new PNodeList();
                collect(list);
                return list;
            }
        }

        private void collect(PNodeList list)
        {
            list.Add(this);
            foreach (var child in children) child.collect(list);
        }

        public void AddInputEventListener(PBasicInputEventHandler listener)
        {
            (listeners = listeners ?? new List<PBasicInputEventHandler>()).Add(listener);
        }

        public void RemoveInputEventListener(PBasicInputEventHandler listener) => listeners?.Remove(listener);

        #endregion

        #region Transform

        /// <summary>The translation part of the transform, in the parent's coordinates.</summary>
        public PointF Offset
        {
            get => new PointF(matrix.OffsetX, matrix.OffsetY);
            set => SetOffset(value.X, value.Y);
        }

        public float OffsetX { get => matrix.OffsetX; set => SetOffset(value, OffsetY); }

        public float OffsetY { get => matrix.OffsetY; set => SetOffset(OffsetX, value); }

        public void SetOffset(float x, float y)
        {
            var e = matrix.Elements;
            setMatrix(new Matrix(e[0], e[1], e[2], e[3], x, y));
        }

        /// <summary>Moves the node in its parent's coordinates, whatever its rotation.</summary>
        public void OffsetBy(float dx, float dy) => SetOffset(OffsetX + dx, OffsetY + dy);

        /// <summary>Moves the node along its own (rotated and scaled) axes.</summary>
        public void TranslateBy(float dx, float dy)
        {
            matrix.Translate(dx, dy);
            InvalidatePaint();
        }

        /// <summary>Turns the node clockwise on screen about its own origin.</summary>
        public void RotateBy(float degrees) => RotateBy(degrees, 0, 0);

        /// <summary>Turns the node about a point in its own coordinates.</summary>
        public void RotateBy(float degrees, float x, float y)
        {
            matrix.RotateAt(degrees, new PointF(x, y));
            InvalidatePaint();
        }

        public float Rotation
        {
            get
            {
                var e = matrix.Elements;
                return (float)(Math.Atan2(e[1], e[0]) * 180 / Math.PI);
            }
            set => RotateBy(value - Rotation);
        }

        /// <summary>Turns the node about the centre of its full bounds, so it stays in place.</summary>
        public void RotateInPlace(float degrees)
        {
            var c = PUtil.CenterOfRectangle(localFullBounds());
            RotateBy(degrees, c.X, c.Y);
        }

        public float Scale
        {
            get
            {
                var e = matrix.Elements;
                return (float)Math.Sqrt(e[0] * e[0] + e[1] * e[1]);
            }
            set
            {
                float s = value / Scale;
                matrix.Scale(s, s);
                InvalidatePaint();
            }
        }

        internal Matrix Transform => matrix;

        private void setMatrix(Matrix m)
        {
            matrix.Dispose();
            matrix = m;
            InvalidatePaint();
        }

        public PointF LocalToParent(PointF point) => transform(matrix, point, false);

        public PointF ParentToLocal(PointF point) => transform(matrix, point, true);

        /// <summary>From this node's coordinates to the root's (the canvas's global coordinates).</summary>
        public PointF LocalToGlobal(PointF point)
        {
            for (var n = this; n != null; n = n.owner) point = n.LocalToParent(point);
            return point;
        }

        public PointF GlobalToLocal(PointF point)
        {
            if (owner != null) point = owner.GlobalToLocal(point);
            return ParentToLocal(point);
        }

        internal static PointF transform(Matrix m, PointF point, bool inverse)
        {
            var pts = new[] { point };
            if (inverse)
            {
                using (var inv = m.Clone())
                {
                    if (!inv.IsInvertible) return point;
                    inv.Invert();
                    inv.TransformPoints(pts);
                }
            }
            else m.TransformPoints(pts);
            return pts[0];
        }

        /// <summary>The rectangle that holds the given rectangle once it is transformed.</summary>
        internal static RectangleF transform(Matrix m, RectangleF r)
        {
            if (r == RectangleF.Empty) return r;
            var pts = new[] { r.Location, new PointF(r.Right, r.Top), new PointF(r.Right, r.Bottom), new PointF(r.Left, r.Bottom) };
            m.TransformPoints(pts);
            float x0 = float.MaxValue, y0 = float.MaxValue, x1 = float.MinValue, y1 = float.MinValue;
            foreach (var p in pts)
            {
                x0 = Math.Min(x0, p.X); y0 = Math.Min(y0, p.Y);
                x1 = Math.Max(x1, p.X); y1 = Math.Max(y1, p.Y);
            }
            return RectangleF.FromLTRB(x0, y0, x1, y1);
        }

        #endregion

        #region Bounds

        /// <summary>The node's own extent in its own coordinates, children left out.</summary>
        public RectangleF Bounds
        {
            get => bounds;
            set => SetBounds(value.X, value.Y, value.Width, value.Height);
        }

        public float X => bounds.X;
        public float Y => bounds.Y;
        public float Width => bounds.Width;
        public float Height => bounds.Height;

        public virtual bool SetBounds(float x, float y, float width, float height)
        {
            bounds = new RectangleF(x, y, width, height);
            InvalidatePaint();
            return true;
        }

        /// <summary>Bounds of the node and all its descendants, in the parent's coordinates.</summary>
        public RectangleF FullBounds => transform(matrix, localFullBounds());

        private RectangleF localFullBounds()
        {
            var r = bounds;
            foreach (var child in children)
            {
                var c = child.FullBounds;
                if (c == RectangleF.Empty) continue;
                r = r == RectangleF.Empty ? c : RectangleF.Union(r, c);
            }
            return r;
        }

        /// <summary>The node's own bounds in the root's (global) coordinates.</summary>
        public RectangleF GlobalBounds
        {
            get
            {
                var r = bounds;
                for (var n = this; n != null; n = n.owner) r = transform(n.matrix, r);
                return r;
            }
        }

        /// <summary>Called by a bounds handle before it starts resizing this node.</summary>
        public virtual void StartResizeBounds() { }

        /// <summary>Called by a bounds handle once a resize has finished.</summary>
        public virtual void EndResizeBounds() { }

        #endregion

        #region Painting

        public Brush Brush
        {
            get => brush;
            set { brush = value; InvalidatePaint(); }
        }

        public bool Visible
        {
            get => visible;
            set { visible = value; InvalidatePaint(); }
        }

        public bool Pickable
        {
            get => pickable;
            set => pickable = value;
        }

        public bool ChildrenPickable
        {
            get => childrenPickable;
            set => childrenPickable = value;
        }

        /// <summary>Asks every canvas that shows this node to paint again.</summary>
        public void InvalidatePaint()
        {
            for (var n = this; n != null; n = n.owner) n.damaged();
        }

        public void Repaint() => InvalidatePaint();

        internal virtual void damaged() { }

        /// <summary>Paints the node, then its children on top, through the node's transform.</summary>
        public virtual void FullPaint(PPaintContext paintContext)
        {
            if (!visible) return;
            var g = paintContext.Graphics;
            var state = g.Save();
            g.MultiplyTransform(matrix);
            Paint(paintContext);
            PaintChildren(paintContext);
            g.Restore(state);
        }

        internal void PaintChildren(PPaintContext paintContext)
        {
            for (int i = 0; i < children.Count; i++) children[i].FullPaint(paintContext);
        }

        /// <summary>Paints the node itself in its own coordinates: the brush over the bounds.</summary>
        protected virtual void Paint(PPaintContext paintContext)
        {
            if (brush != null && !bounds.IsEmpty) paintContext.Graphics.FillRectangle(brush, bounds);
        }

        #endregion

        #region Picking and input

        /// <summary>
        /// Finds the topmost pickable node under a point given in the parent's coordinates; pixel is
        /// the size of one screen pixel there. The nodes from this one down to it go into path.
        /// </summary>
        internal virtual bool Pick(List<PNode> path, PointF point, float pixel)
        {
            if (!visible) return false;
            point = ParentToLocal(point);
            pixel /= Math.Max(Scale, 1e-12f);
            if (childrenPickable)
            {
                for (int i = children.Count - 1; i >= 0; i--)
                {
                    if (children[i].Pick(path, point, pixel))
                    {
                        path.Insert(0, this);
                        return true;
                    }
                }
            }
            if (!pickable || !HitTest(point, pixel)) return false;
            path.Insert(0, this);
            return true;
        }

        /// <summary>Whether a point in local coordinates touches the node, within two pixels.</summary>
        internal virtual bool HitTest(PointF point, float pixel)
        {
            if (bounds == RectangleF.Empty) return false;
            var r = bounds;
            r.Inflate(2 * pixel, 2 * pixel);
            return r.Contains(point);
        }

        public virtual void OnMouseEnter(PInputEventArgs e) { }

        public virtual void OnMouseLeave(PInputEventArgs e) { }

        #endregion
    }

    /// <summary>A node that groups the nodes a camera shows.</summary>
    public class PLayer : PNode
    {
        internal readonly List<PCamera> cameras = new List<PCamera>();

        internal override void damaged()
        {
            foreach (var camera in cameras) camera.damaged();
        }
    }

    /// <summary>The top of a canvas's scene graph; its coordinates are the global ones.</summary>
    public class PRoot : PNode
    {
        internal readonly List<PCanvas> canvases = new List<PCanvas>();

        internal override void damaged()
        {
            foreach (var canvas in canvases) canvas.requestPaint();
        }
    }
}
