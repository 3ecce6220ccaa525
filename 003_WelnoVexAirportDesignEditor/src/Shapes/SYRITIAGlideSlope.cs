/*
 * Wraps an ILS glide slope scenery object as a draggable map shape that draws a small triangle
 * pointing out from the node's origin, turned to the heading of the glide slope's parent Vor.
 * Label text and heading both come from that parent, so the glide slope is always shown in terms
 * of its localiser. Do, Undo and Redo first pass the change to the scenery object and then move
 * currentState between the shape's undo and redo stacks. Each Draw first removes the rotation and
 * offset of the previous Draw before drawing again, so the transforms do not build up.
 */
using System;
using System.Drawing;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using UMD.HCIL.Piccolo.Nodes;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    /*
     * An GlideSlope 
     */
    [Serializable]
    public class SYRITIAGlideSlope : SYRITIAShapeBase
    {

        #region Variables

        /// <summary>
        /// The same object as sceneryObject, kept with its GlideSlope type. Its Parent is cast to
        /// Vor for labels and heading.
        /// </summary>
        private GlideSlope glideSlope;
        /// <summary>
        /// Entry moved between undoStack and redoStack by Do, Undo and Redo.
        /// </summary>
        private SYRITIAGlideSlope currentState;

        #endregion

        #region Constructor(s)

        public SYRITIAGlideSlope(GlideSlope pGlideSlope)
        {
            sceneryObject = pGlideSlope;
            glideSlope = pGlideSlope;
            displayName = pGlideSlope.Name;
            // Points the model back at this shape, so code that holds the scenery object can reach
            // its shape through Tag, as SYRITIAIls.Draw does with its items.
            pGlideSlope.Tag = this;
            initialize();
        }

        private void initialize()
        {
            // Tells the first Draw that there is no earlier rotation or offset to undo.
            drawn = false;
            IsDraggable = true;
            shapeType = ShapeType.GlideSlope;
            G.Layers.AssignLayer(this);
        }

        #endregion

        #region Methods

        public override void Do(bool cascade)
        {
            // The scenery object applies the change before the shape records its own state.
            glideSlope.Do(true);
            SaveState();
            undoStack.Push(currentState);
            // A new action starts a new branch of history, so older redo entries can no longer be
            // replayed.
            redoStack.Clear();
        }

        public override void Undo(bool cascade)
        {
            // Does nothing on an empty stack, so an extra Undo leaves both the model and the shape
            // as they are.
            if (undoStack.Count > 0)
            {
                glideSlope.Undo(true);
                SaveState();
                redoStack.Push(currentState);
                // The cast holds because the only entries pushed onto these stacks are
                // currentState values of this type.
                currentState = (SYRITIAGlideSlope)(undoStack.Pop());
                RestoreState();
            }
        }

        public override void Redo(bool cascade)
        {
            if (redoStack.Count > 0)
            {
                glideSlope.Redo(true);
                SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIAGlideSlope)(redoStack.Pop());
                RestoreState();
            }
        }

        public override void SaveState()
        {

        }

        public override void RestoreState()
        {

        }

        public override string Name()
        {
            // A glide slope with no parent has no label, because the ident, runway and frequency
            // all belong to the parent Vor.
            if (glideSlope.Parent == null)
            {
                return string.Empty;
            }
            else
            {
                Vor vor = (Vor)glideSlope.Parent;
                // The runway text is a field taken out of the Vor's name with NthField, split on
                // spaces.
                string rwy = vor.VorName.NthField(" ", 999);
                // The frequency uses "#" placeholders, so trailing zeros are dropped: 110.30 shows
                // as "110.3MHz" and 109.55 as "109.55MHz".
                string n = "ILS Glide Slope\r\n" + "Ident: " + vor.Ident + "\r\n" + "Runway: " + rwy + "\r\nFreq: " +
                        vor.Frequency.ToString("###.##MHz");
                // Only StockLocked adds the "From Stock" line. Plain Locked adds nothing here.
                if (vor.LockStatus == LockStatus.StockLocked)
                {
                    n = n + "\r\nFrom Stock";
                }
                return n;
            }
        }

        public override string ShortName()
        {
            if (glideSlope.Parent == null)
            {
                return string.Empty;
            }
            else
            {
                Vor vor = (Vor)glideSlope.Parent;
                string rwy = vor.VorName.NthField(" ", 999);
                // No separators are added, so ident "IABC" with runway "09" gives "ILS GSIABC09".
                return "ILS GS" + vor.Ident + rwy;
            }
        }

        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);
            // Piccolo's RotateBy adds to the current transform. The last heading is taken back out
            // first, otherwise each redraw would add the heading again.
            if (drawn)
            {
                RotateBy((float)(-(currentHeading)));
                ReverseOffset();
            }
            drawn = true;
            doDrawing(drawType);
            SetOffset();
            Vor vor = (Vor)glideSlope.Parent;
            // The heading is saved so that the next Draw can undo exactly this rotation.
            currentHeading = (float)(vor.Heading);
            RotateBy(currentHeading);
            InvalidatePaint();
        }

        private void doDrawing(DrawType drawType)
        {
            switch (drawType)
            {
                case DrawType.Hidden:
                    break;
                case DrawType.Normal:
                    // The triangle has its apex at the origin and a base 40 units wide at y = 100,
                    // so it widens away from the anchor point before rotation.
                    PointF[] p = new PointF[3];
                    p[0].X = 0;
                    p[0].Y = 0;
                    p[1].X = -20;
                    p[1].Y = 100;
                    p[2].X = 20;
                    p[2].Y = 100;
                    AddPolygon(p);
                    SetColors();
                    break;
                case DrawType.Selected:
                    PointF[] p1 = new PointF[3];
                    p1[0].X = 0;
                    p1[0].Y = 0;
                    p1[1].X = -20;
                    p1[1].Y = 100;
                    p1[2].X = 20;
                    p1[2].Y = 100;
                    AddPolygon(p1);
                    if (sceneryObject.LockStatus == LockStatus.Locked)
                    {
                        this.Brush = Helpers.DrawingHelper.SYRITIALockedItemBrush;
                    }
                    else
                    {
                        this.Brush = Helpers.DrawingHelper.SYRITIASelectedItemBrush;
                    }
                    // No pen, so a selected glide slope shows as a filled triangle without an
                    // outline.
                    Pen = null;
                    break;
                case DrawType.Night:
                    break;
            }
        }

        public override void SetColors()
        {
            SetBrush(G.ColorSettings.GetColor(SYRITIAColorType.NAVAID_GLIDESLOPE), G.Night, G.NightDarkenFactor);
            Pen = null;
        }

        #endregion
    }
}
