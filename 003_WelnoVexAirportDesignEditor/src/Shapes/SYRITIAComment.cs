/*
 * Wraps a Comment scenery element as a draggable shape on the editor canvas. The constructor links
 * shape and element both ways and then runs initialize. Draw renders a square outline with an icon
 * child, and the pen colour depends on the DrawType. Do, Undo and Redo first forward to the
 * element with cascade set to true, then move currentState between the undo and redo stacks.
 */
using System.Drawing;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.Flightsim.Scenery;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using UMD.HCIL.Piccolo.Nodes;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [System.Serializable]
    public class SYRITIAComment : SYRITIAShapeBase
    {
        //Fields
        private SYRITIAComment currentState;
        /// <summary>
        /// Loaded from comment.png in the application's startup folder each time an instance is
        /// created, including through the parameterless constructor; every draw reuses this one
        /// node.
        /// </summary>
        private PImage node = new PImage(System.Windows.Forms.Application.StartupPath + @"\comment.png");
        /// <summary>
        /// Only the Comment constructor sets this; with the parameterless constructor it stays
        /// null, so Do, Undo and Redo would throw.
        /// </summary>
        private Comment comment;
        private float penSize;
        /// <summary>
        /// Used as both corner and extent, so drawLines calls AddRectangle(-10, -10, 10, 10): a 10
        /// by 10 square from (-10, -10) to (0, 0).
        /// </summary>
        private float size = 10f;

        //Constructors
        public SYRITIAComment()
        {
        }

        public SYRITIAComment(Comment pComment)
        {
            this.sceneryObject = pComment;
            this.comment = pComment;
            this.displayName = pComment.Name;
            // Back-reference from the element to its shape, set before initialize so the pair is
            // complete by the time the layer is assigned.
            pComment.Tag = this;
            this.initialize();
        }

        //Methods
        private void initialize()
        {
            // A false value makes the first Draw skip ReverseOffset.
            this.drawn = false;
            this.IsDraggable = true;
            this.shapeType = ShapeType.Comment;
            this.Brush = System.Drawing.Brushes.Transparent;
            G.Layers.AssignLayer(this);
        }

        /// <summary>
        /// The element is always applied with cascade true, whatever value is passed in. Clearing
        /// the redo stack afterwards stops an older undone step from being redone on top of a new
        /// action.
        /// </summary>
        public override void Do(bool cascade)
        {
            this.comment.Do(true);
            this.SaveState();
            this.undoStack.Push(this.currentState);
            this.redoStack.Clear();
        }

        /// <summary>
        /// Does nothing when the undo stack is empty. Otherwise the element is undone, the current
        /// slot goes to the redo stack, and the undo stack's top becomes current.
        /// </summary>
        public override void Undo(bool cascade)
        {
            if (this.undoStack.Count > 0)
            {
                this.comment.Undo(true);
                this.SaveState();
                this.redoStack.Push(this.currentState);
                // The cast throws InvalidCastException if the stack holds anything other than this
                // type or null.
                this.currentState = (SYRITIAComment)this.undoStack.Pop();
                this.RestoreState();
            }
        }

        public override void Redo(bool cascade)
        {
            if (this.redoStack.Count > 0)
            {
                this.comment.Redo(true);
                this.SaveState();
                this.undoStack.Push(this.currentState);
                this.currentState = (SYRITIAComment)this.redoStack.Pop();
                this.RestoreState();
            }
        }

        /// <summary>
        /// Empty, so the pushes in Do, Undo and Redo store currentState unchanged.
        /// </summary>
        public override void SaveState()
        {
        }

        public override void RestoreState()
        {
        }

        public override string Name()
        {
            return "Comment:";
        }

        public override string ShortName()
        {
            return "Comment:";
        }


        /// <summary>
        /// From the second call on, ReverseOffset runs before redrawing and SetOffset after it, so
        /// the two calls stay paired around each redraw.
        /// </summary>
        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);
            if (this.drawn)
            {
                this.ReverseOffset();
            }

            this.drawn = true;
            this.doDrawing(drawType);
            this.SetOffset();
            this.InvalidatePaint();

        }
        /// <summary>
        /// Hidden, Night and any other value draw nothing; only Normal and Selected add geometry.
        /// </summary>
        private void doDrawing(DrawType drawType)
        {
            this.penSize = G.VertexSize / 3f;
            switch (drawType)
            {
                case DrawType.Hidden:
                    break;
                case DrawType.Normal:

                    this.Pen = System.Drawing.Pens.RoyalBlue;
                    // Only Normal turns child picking off, so the icon does not take mouse hits
                    // from this shape; Selected leaves the setting as it was.
                    this.ChildrenPickable = false;
                    this.drawLines(drawType);
                    break;
                case DrawType.Selected:
                    this.Pen = System.Drawing.Pens.Orange;
                    this.drawLines(drawType);
                    break;
                case DrawType.Night:
                    break;
                default:
                    break;
            }
        }

        private void drawLines(DrawType drawType)
        {
            AddRectangle(-size, -size, size, size);
            node.SetBounds(-size, -size, size, size);
            this.AddChild(node);
        }
    }
}
