// Stand-in for Piccolo.NET's input events (UMD.HCIL.Piccolo.Event), written from the editor's
// calls, not from Piccolo's source. The canvas builds a PInputEventArgs for each mouse or key
// event and hands it to the handlers on the nodes under the pointer.
using System;
using System.Drawing;
using System.Windows.Forms;
using UMD.HCIL.Piccolo.Util;

namespace UMD.HCIL.Piccolo.Event
{
    public class PInputEventArgs : EventArgs
    {
        /// <summary>The pointer in global coordinates (those of the layers' parent, the root).</summary>
        public PointF Position { get; internal set; }

        /// <summary>The pointer in the canvas's pixels.</summary>
        public PointF CanvasPosition { get; internal set; }

        /// <summary>How far the pointer moved since the last mouse event, in global units.</summary>
        public SizeF Delta { get; internal set; }

        /// <summary>The nodes under the pointer, from the camera down to the picked node; for a
        /// drag or a release, those under it when the button went down.</summary>
        public PPickPath Path { get; internal set; }

        public PNode PickedNode => Path?.PickedNode;

        public PCamera Camera => Path?.TopCamera;

        public MouseButtons Button { get; internal set; }

        public int WheelDelta { get; internal set; }

        public Keys KeyCode { get; internal set; }

        public Keys Modifiers { get; internal set; }

        public bool IsMouseEvent { get; internal set; }

        /// <summary>Set by a handler to keep the event from the handlers further up the path.</summary>
        public bool Handled { get; set; }
    }

    /// <summary>A handler for the events of the node it is added to and of the nodes below it.</summary>
    public class PBasicInputEventHandler
    {
        /// <summary>Whether the handler takes the event at all; by default unless handled already.</summary>
        public virtual bool DoesAcceptEvent(PInputEventArgs e) => !e.Handled;

        public virtual void OnMouseDown(object sender, PInputEventArgs e) { }
        public virtual void OnMouseDrag(object sender, PInputEventArgs e) { }
        public virtual void OnMouseUp(object sender, PInputEventArgs e) { }
        public virtual void OnMouseMove(object sender, PInputEventArgs e) { }
        public virtual void OnClick(object sender, PInputEventArgs e) { }
        public virtual void OnDoubleClick(object sender, PInputEventArgs e) { }
        public virtual void OnMouseWheel(object sender, PInputEventArgs e) { }
        public virtual void OnKeyDown(object sender, PInputEventArgs e) { }
        public virtual void OnKeyUp(object sender, PInputEventArgs e) { }
    }

    /// <summary>
    /// Turns press, drag and release into a drag sequence: OnStartDrag at the first move with the
    /// button down, OnDrag at each move, OnEndDrag at the release.
    /// </summary>
    public class PDragSequenceEventHandler : PBasicInputEventHandler
    {
        private bool dragging;

        public bool IsDragging => dragging;

        /// <summary>Where the button went down, in global coordinates.</summary>
        public PointF MousePressedPosition { get; private set; }

        public override void OnMouseDown(object sender, PInputEventArgs e)
        {
            dragging = false;
            MousePressedPosition = e.Position;
        }

        public override void OnMouseDrag(object sender, PInputEventArgs e)
        {
            if (!dragging)
            {
                dragging = true;
                OnStartDrag(sender, e);
            }
            OnDrag(sender, e);
        }

        public override void OnMouseUp(object sender, PInputEventArgs e)
        {
            if (!dragging) return;
            dragging = false;
            OnEndDrag(sender, e);
        }

        protected virtual void OnStartDrag(object sender, PInputEventArgs e) { }
        protected virtual void OnDrag(object sender, PInputEventArgs e) { }
        protected virtual void OnEndDrag(object sender, PInputEventArgs e) { }
    }
}
