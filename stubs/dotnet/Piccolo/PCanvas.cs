// Stand-in for Piccolo.NET's PCamera and PCanvas (UMD.HCIL.Piccolo), written from the editor's
// calls, not from Piccolo's source. The camera shows its layers through a view transform that
// pans and zooms; the canvas is a WinForms control that paints the camera with GDI+ and hands
// mouse and key input to the nodes under the pointer and to the registered handlers.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using UMD.HCIL.Piccolo.Event;
using UMD.HCIL.Piccolo.Util;

namespace UMD.HCIL.Piccolo
{
    public class PCamera : PNode
    {
        private readonly List<PLayer> layers = new List<PLayer>();
        private Matrix view = new Matrix();
        internal PCanvas canvas;

        /// <summary>Adds a layer to show; a layer added later paints over the earlier ones.</summary>
        public void AddLayer(PLayer layer)
        {
            if (layers.Contains(layer)) return;
            layers.Add(layer);
            layer.cameras.Add(this);
            InvalidatePaint();
        }

        public void RemoveLayer(PLayer layer)
        {
            if (!layers.Remove(layer)) return;
            layer.cameras.Remove(this);
            InvalidatePaint();
        }

        /// <summary>From global coordinates to the camera's (the canvas's pixels).</summary>
        public Matrix ViewMatrix
        {
            get => view.Clone();
            set
            {
                view = value.Clone();
                InvalidatePaint();
            }
        }

        /// <summary>Screen pixels per global unit. Setting it zooms about the view's centre.</summary>
        public float ViewScale
        {
            get
            {
                var e = view.Elements;
                return (float)Math.Sqrt(Math.Abs(e[0] * e[3] - e[1] * e[2]));
            }
            set
            {
                var b = ViewBounds;
                ScaleViewBy(value / ViewScale, b.X + b.Width / 2, b.Y + b.Height / 2);
            }
        }

        /// <summary>Zooms by a factor, keeping the global point (x, y) where it is on screen.</summary>
        public void ScaleViewBy(float scale, float x, float y)
        {
            view.Translate(x, y);
            view.Scale(scale, scale);
            view.Translate(-x, -y);
            InvalidatePaint();
        }

        /// <summary>Pans the view by a distance in global units.</summary>
        public void TranslateViewBy(float dx, float dy)
        {
            view.Translate(dx, dy);
            InvalidatePaint();
        }

        /// <summary>The part of the global plane that the camera shows.</summary>
        public RectangleF ViewBounds
        {
            get
            {
                using (var inv = view.Clone())
                {
                    inv.Invert();
                    return transform(inv, Bounds);
                }
            }
        }

        internal PointF viewToGlobal(PointF point) => transform(view, point, true);

        internal override void damaged() => canvas?.requestPaint();

        public override void FullPaint(PPaintContext paintContext)
        {
            if (!Visible) return;
            var g = paintContext.Graphics;
            var state = g.Save();
            g.MultiplyTransform(Transform);
            Paint(paintContext);
            var inner = g.Save();
            g.MultiplyTransform(view);
            foreach (var layer in layers) layer.FullPaint(paintContext);
            g.Restore(inner);
            PaintChildren(paintContext);
            g.Restore(state);
        }

        /// <summary>The nodes under a point on the canvas; the camera itself when nothing else is there.</summary>
        public PPickPath Pick(PointF canvasPoint)
        {
            var path = new PPickPath(this);
            var local = ParentToLocal(canvasPoint);
            float pixel = 1 / Math.Max(Scale, 1e-12f);
            for (int i = children.Count - 1; i >= 0; i--)
                if (children[i].Pick(path.nodes, local, pixel)) break;
            if (path.nodes.Count == 0)
            {
                var global = viewToGlobal(local);
                for (int i = layers.Count - 1; i >= 0; i--)
                    if (layers[i].Pick(path.nodes, global, pixel / Math.Max(ViewScale, 1e-12f))) break;
            }
            path.nodes.Insert(0, this);
            return path;
        }
    }

    public class PCanvas : Control
    {
        private bool paintPending;
        private PPickPath pressPath, hoverPath;
        private PointF lastGlobal;

        public PCanvas()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint
                | ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
            Root = new PRoot();
            Camera = new PCamera { canvas = this };
            Layer = new PLayer();
            Root.canvases.Add(this);
            Root.AddChild(Camera);
            Root.AddChild(Layer);
            Camera.AddLayer(Layer);
        }

        public PRoot Root { get; }

        public PCamera Camera { get; }

        /// <summary>The layer that the canvas starts with, shown by its camera.</summary>
        public PLayer Layer { get; }

        /// <summary>Adds a handler to the camera, which is on the path of every event.</summary>
        public void AddInputEventListener(PBasicInputEventHandler listener) => Camera.AddInputEventListener(listener);

        public void RemoveInputEventListener(PBasicInputEventHandler listener) => Camera.RemoveInputEventListener(listener);

        internal void requestPaint()
        {
            if (paintPending) return;
            paintPending = true;
            Invalidate();
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            Camera.SetBounds(0, 0, ClientSize.Width, ClientSize.Height);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            paintPending = false;
            // The whole camera is painted: under Mono, a clip left on the Graphics is wrongly
            // carried through the nodes' transforms and cuts shapes apart.
            e.Graphics.ResetClip();
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
            Camera.FullPaint(new PPaintContext(e.Graphics));
            base.OnPaint(e);
        }

        #region Input

        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Left: case Keys.Right: case Keys.Up: case Keys.Down: return true;
            }
            return base.IsInputKey(keyData);
        }

        private PInputEventArgs mouseArgs(MouseEventArgs m, PPickPath path)
        {
            var global = Camera.viewToGlobal(Camera.ParentToLocal(m.Location));
            var e = new PInputEventArgs
            {
                Path = path,
                Position = global,
                CanvasPosition = m.Location,
                Delta = new SizeF(global.X - lastGlobal.X, global.Y - lastGlobal.Y),
                Button = m.Button,
                WheelDelta = m.Delta,
                Modifiers = ModifierKeys,
                IsMouseEvent = true
            };
            lastGlobal = global;
            return e;
        }

        /// <summary>
        /// Hands an event to the handlers along the path, from the picked node up to the camera,
        /// until one marks it handled.
        /// </summary>
        private static void dispatch(PInputEventArgs e, Action<PBasicInputEventHandler, object, PInputEventArgs> call)
        {
            var nodes = e.Path.nodes;
            for (int i = nodes.Count - 1; i >= 0 && !e.Handled; i--)
            {
                if (nodes[i].listeners == null) continue;
                foreach (var handler in nodes[i].listeners.ToArray())
                {
                    if (!handler.DoesAcceptEvent(e)) continue;
                    call(handler, nodes[i], e);
                    if (e.Handled) break;
                }
            }
        }

        /// <summary>Tells the nodes that the pointer left or entered them.</summary>
        private void updateHover(PPickPath path, PInputEventArgs e)
        {
            var before = hoverPath?.nodes ?? new List<PNode>();
            var after = path?.nodes ?? new List<PNode>();
            hoverPath = path;
            for (int i = before.Count - 1; i >= 0; i--)
                if (!after.Contains(before[i])) before[i].OnMouseLeave(e);
            foreach (var node in after)
                if (!before.Contains(node)) node.OnMouseEnter(e);
        }

        protected override void OnMouseDown(MouseEventArgs m)
        {
            base.OnMouseDown(m);
            Focus();
            pressPath = Camera.Pick(m.Location);
            dispatch(mouseArgs(m, pressPath), (h, s, e) => h.OnMouseDown(s, e));
        }

        protected override void OnMouseMove(MouseEventArgs m)
        {
            base.OnMouseMove(m);
            if (pressPath != null && m.Button != MouseButtons.None)
            {
                dispatch(mouseArgs(m, pressPath), (h, s, e) => h.OnMouseDrag(s, e));
                return;
            }
            var e2 = mouseArgs(m, Camera.Pick(m.Location));
            updateHover(e2.Path, e2);
            dispatch(e2, (h, s, e) => h.OnMouseMove(s, e));
        }

        protected override void OnMouseUp(MouseEventArgs m)
        {
            base.OnMouseUp(m);
            if (pressPath != null) dispatch(mouseArgs(m, pressPath), (h, s, e) => h.OnMouseUp(s, e));
            pressPath = null;
            var e2 = mouseArgs(m, Camera.Pick(m.Location));
            updateHover(e2.Path, e2);
        }

        protected override void OnMouseClick(MouseEventArgs m)
        {
            base.OnMouseClick(m);
            dispatch(mouseArgs(m, Camera.Pick(m.Location)), (h, s, e) => h.OnClick(s, e));
        }

        protected override void OnMouseDoubleClick(MouseEventArgs m)
        {
            base.OnMouseDoubleClick(m);
            dispatch(mouseArgs(m, Camera.Pick(m.Location)), (h, s, e) => h.OnDoubleClick(s, e));
        }

        protected override void OnMouseWheel(MouseEventArgs m)
        {
            base.OnMouseWheel(m);
            dispatch(mouseArgs(m, Camera.Pick(m.Location)), (h, s, e) => h.OnMouseWheel(s, e));
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            if (pressPath == null) updateHover(null, new PInputEventArgs { Position = lastGlobal, IsMouseEvent = true });
        }

        private void key(KeyEventArgs k, Action<PBasicInputEventHandler, object, PInputEventArgs> call)
        {
            var e = new PInputEventArgs
            {
                Path = hoverPath ?? Camera.Pick(PointToClient(MousePosition)),
                Position = lastGlobal,
                KeyCode = k.KeyCode,
                Modifiers = k.Modifiers
            };
            dispatch(e, call);
            k.Handled = e.Handled;
        }

        protected override void OnKeyDown(KeyEventArgs k)
        {
            base.OnKeyDown(k);
            key(k, (h, s, e) => h.OnKeyDown(s, e));
        }

        protected override void OnKeyUp(KeyEventArgs k)
        {
            base.OnKeyUp(k);
            key(k, (h, s, e) => h.OnKeyUp(s, e));
        }

        #endregion
    }
}
