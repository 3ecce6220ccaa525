// Stand-in for Piccolo.NET's handles (UMD.HCIL.Piccolo.Handles, UMD.HCIL.PiccoloX.Handles) and
// PXUtil (UMD.HCIL.PiccoloX.Util), written from the editor's calls, not from Piccolo's source.
// A handle is a small square of fixed screen size on its parent node; a bounds handle sits on a
// side or corner of the parent's bounds and resizes them when dragged.
using System;
using System.Drawing;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Event;
using UMD.HCIL.Piccolo.Util;
using UMD.HCIL.PiccoloX.Util;

namespace UMD.HCIL.Piccolo.Handles
{
    /// <summary>A draggable square, HandleSize pixels wide at any zoom, that keeps the drag to itself.</summary>
    public abstract class PHandle : PNode
    {
        public const float HandleSize = 8;

        protected PHandle()
        {
            Brush = Brushes.White;
            AddInputEventListener(new dragger(this));
        }

        /// <summary>The handle's centre, in its own coordinates.</summary>
        protected abstract PointF Locate();

        protected virtual void StartHandleDrag(PInputEventArgs e) { }
        protected abstract void DragHandle(PInputEventArgs e);
        protected virtual void EndHandleDrag(PInputEventArgs e) { }

        protected override void Paint(PPaintContext paintContext)
        {
            float half = HandleSize / 2 / paintContext.Scale;
            var c = Locate();
            var r = new RectangleF(c.X - half, c.Y - half, 2 * half, 2 * half);
            paintContext.Graphics.FillRectangle(Brush, r);
            using (var pen = new Pen(Color.Black, 1 / paintContext.Scale))
                paintContext.Graphics.DrawRectangle(pen, r.X, r.Y, r.Width, r.Height);
        }

        internal override bool HitTest(PointF point, float pixel)
        {
            var c = Locate();
            float reach = (HandleSize / 2 + 1) * pixel;
            return Math.Abs(point.X - c.X) <= reach && Math.Abs(point.Y - c.Y) <= reach;
        }

        private class dragger : PDragSequenceEventHandler
        {
            private readonly PHandle handle;

            public dragger(PHandle handle)
            {
                this.handle = handle;
            }

            public override void OnMouseDown(object sender, PInputEventArgs e)
            {
                base.OnMouseDown(sender, e);
                e.Handled = true;
            }

            public override void OnMouseDrag(object sender, PInputEventArgs e)
            {
                base.OnMouseDrag(sender, e);
                e.Handled = true;
            }

            public override void OnMouseUp(object sender, PInputEventArgs e)
            {
                base.OnMouseUp(sender, e);
                e.Handled = true;
            }

            protected override void OnStartDrag(object sender, PInputEventArgs e) => handle.StartHandleDrag(e);
            protected override void OnDrag(object sender, PInputEventArgs e) => handle.DragHandle(e);
            protected override void OnEndDrag(object sender, PInputEventArgs e) => handle.EndHandleDrag(e);
        }
    }
}

namespace UMD.HCIL.PiccoloX.Handles
{
    using UMD.HCIL.Piccolo.Handles;

    /// <summary>A handle on a side or corner of its parent's bounds that moves that side or corner.</summary>
    public class PBoundsHandle : PHandle
    {
        private readonly int sideX, sideY;
        private RectangleF startBounds;

        /// <summary>sideX and sideY are -1, 0 or 1: left, middle or right and top, middle or bottom.</summary>
        public PBoundsHandle(int sideX, int sideY)
        {
            this.sideX = sideX;
            this.sideY = sideY;
        }

        public static void AddAllBoundsHandlesTo(PNode node)
        {
            for (int x = -1; x <= 1; x++)
                for (int y = -1; y <= 1; y++)
                    if (x != 0 || y != 0) node.AddChild(new PBoundsHandle(x, y));
        }

        public static void AddLeftBoundHandleTo(PNode node) => node.AddChild(new PBoundsHandle(-1, 0));
        public static void AddRightBoundHandleTo(PNode node) => node.AddChild(new PBoundsHandle(1, 0));
        public static void AddTopBoundHandleTo(PNode node) => node.AddChild(new PBoundsHandle(0, -1));
        public static void AddBottomBoundHandleTo(PNode node) => node.AddChild(new PBoundsHandle(0, 1));

        protected override PointF Locate()
        {
            var b = Parent == null ? RectangleF.Empty : Parent.Bounds;
            return ParentToLocal(new PointF(b.X + b.Width * (sideX + 1) / 2, b.Y + b.Height * (sideY + 1) / 2));
        }

        protected override void StartHandleDrag(PInputEventArgs e)
        {
            startBounds = Parent.Bounds;
            Parent.StartResizeBounds();
        }

        /// <summary>
        /// Moves the handle's sides to the pointer, never past the opposite side. With
        /// PXUtil.ConstrainDrag the other direction scales by the same factor about its centre.
        /// </summary>
        protected override void DragHandle(PInputEventArgs e)
        {
            var p = Parent.GlobalToLocal(e.Position);
            var b = startBounds;
            float left = b.Left, top = b.Top, right = b.Right, bottom = b.Bottom;
            if (sideX < 0) left = Math.Min(p.X, right);
            if (sideX > 0) right = Math.Max(p.X, left);
            if (sideY < 0) top = Math.Min(p.Y, bottom);
            if (sideY > 0) bottom = Math.Max(p.Y, top);
            if (PXUtil.ConstrainDrag && b.Width > 0 && b.Height > 0)
            {
                if (sideX != 0)
                {
                    float h = b.Height * (right - left) / b.Width, cy = b.Top + b.Height / 2;
                    top = cy - h / 2; bottom = cy + h / 2;
                }
                else
                {
                    float w = b.Width * (bottom - top) / b.Height, cx = b.Left + b.Width / 2;
                    left = cx - w / 2; right = cx + w / 2;
                }
            }
            Parent.SetBounds(left, top, right - left, bottom - top);
        }

        protected override void EndHandleDrag(PInputEventArgs e) => Parent?.EndResizeBounds();
    }
}

namespace UMD.HCIL.PiccoloX.Util
{
    public static class PXUtil
    {
        /// <summary>When set, a bounds handle keeps its node's proportions as it resizes it.</summary>
        public static bool ConstrainDrag { get; set; }
    }
}

namespace UMD.HCIL.PiccoloX.Nodes
{
    // The editor imports this namespace but calls nothing in it.
    internal static class NamespaceMarker { }
}
