/*
 * Presents a DME scenery object as a draggable canvas shape. The constructor links the DME and
 * this shape through Tag and hands the shape to the layer manager. Draw builds a 40-unit square
 * and turns it to the heading of the DME's parent Vor. Name and ShortName build their labels from
 * that same parent Vor. Do, Undo and Redo forward to the DME with cascade set, then move
 * currentState between the undo and redo stacks, so the DME and the shape step together.
 */
using System;
using System.Drawing;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using UMD.HCIL.Piccolo;
using WelnoVex.Flightsim.Enumerations;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIADme : SYRITIAShapeBase
    {
        #region Private Fields

        /// <summary>
        /// The wrapped DME; the constructor also stores this same object in sceneryObject.
        /// </summary>
        private DME dme;
        /// <summary>
        /// Snapshot moved between undoStack and redoStack; SaveState leaves it unchanged here.
        /// </summary>
        private SYRITIADme currentState;

        #endregion

        #region Constructors

        /// <summary>
        /// Constructor
        /// </summary>
        public SYRITIADme(DME pDme)
        {
            sceneryObject = pDme;
            dme = pDme;

            displayName = dme.Name;
            // Tag points back from the scenery object to this shape.
            pDme.Tag = this;

            Initialize();
        }

        /// <summary>
        /// Initialize method
        /// </summary>
        private void Initialize()
        {
            // With drawn false, the first Draw skips undoing a rotation and offset that were never
            // applied.
            drawn = false;
            IsDraggable = true;
            shapeType = ShapeType.Dme;
            G.Layers.AssignLayer(this);
        }

        #endregion

        #region Overridden Inherited Methods

        /// <summary>
        /// Do method.
        /// </summary>
        /// <param name="cascade">True to cascade the operation.</param>
        public override void Do(bool cascade)
        {
            dme.Do(true);

            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        /// <summary>
        /// Undo method.
        /// </summary>
        /// <param name="cascade">True to cascade the operation.</param>
        public override void Undo(bool cascade)
        {
            // An empty undo stack makes Undo do nothing, and the DME is left untouched too.
            if (undoStack.Count > 0)
            {
                dme.Undo(true);

                SaveState();
                redoStack.Push(currentState);
                // The current entry has already gone onto redoStack, so a later Redo can return to
                // it after the popped entry takes its place.
                currentState = (SYRITIADme)undoStack.Pop();
                RestoreState();
            }
        }

        /// <summary>
        /// Redo method.
        /// </summary>
        /// <param name="cascade">True to cascade the operation.</param>
        public override void Redo(bool cascade)
        {
            if (redoStack.Count > 0)
            {
                dme.Redo(true);

                SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIADme)redoStack.Pop();
                RestoreState();
            }
        }

        /// <summary>
        /// Save state method.
        /// </summary>
        public override void SaveState()
        {
        }

        /// <summary>
        /// Restore state method.
        /// </summary>
        public override void RestoreState()
        {
        }

        /// <summary>
        /// Name method.
        /// </summary>
        /// <returns>Name string.</returns>
        public override string Name()
        {
            // Without a parent there is no Vor to read, so an empty label is returned.
            if (dme.Parent == null)
            {
                return String.Empty;
            }
            var vorParentILSLoc = (Vor)dme.Parent;
            // The runway text is the field that NthField picks from VorName, using a space as
            // separator.
            var rw = vorParentILSLoc.VorName.NthField(" ", 999);
            // The label lines are joined with CR LF, so it displays as several lines.
            var ret = "ILS DME\r\nIdent: " + vorParentILSLoc.Ident
                 + "\r\nRunway: " + rw
                 + "\r\nFreq: " + vorParentILSLoc.Frequency.ToString("###.##MHz");
            // Only StockLocked adds the From Stock line; other lock states leave the label as
            // built.
            if (vorParentILSLoc.LockStatus == LockStatus.StockLocked)
            {
                ret = ret + "\r\nFrom Stock";
            }

            return ret;
        }

        /// <summary>
        /// ShortName method.
        /// </summary>
        /// <returns>Short name string.</returns>
        public override string ShortName()
        {
            // The parts are joined with no separator, so Ident "X" and runway field "27" give "ILS
            // DMEX27".
            return dme.Parent == null ? String.Empty : "ILS DME" + ((Vor)dme.Parent).Ident + @"" + ((Vor)dme.Parent).VorName.NthField(" ", 999);
        }

        /// <summary>
        /// Draw method.
        /// </summary>
        /// <param name="drawType">Draw Type.</param>
        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);
            if (drawn)
            {
                // On a redraw, the previous heading rotation and offset are undone first so
                // rotations do not pile up; heading 90 followed by 120 ends at 120, not 210.
                RotateBy(-currentHeading);
                ReverseOffset();
            }

            drawn = true;

            doDrawing(drawType);

            SetOffset();

            // The heading is read from the parent Vor after drawing, so the parent must be set
            // before Draw is called.
            var vorParentILSLoc = (Vor)dme.Parent;
            currentHeading = (float)vorParentILSLoc.Heading;

            RotateBy(currentHeading);
            InvalidatePaint();
        }

        #endregion

        #region Private Methods

        private void doDrawing(DrawType drawType)
        {
            switch (drawType)
            {
                case DrawType.Hidden:
                    break;
                case DrawType.Normal:
                    // A 40 by 40 square centred on the node origin, which is the point the shape
                    // rotates about.
                    AddRectangle(-20, -20, 40, 40);
                    SetColors();
                    // Children are not pickable, so clicks on the centre spot land on the shape
                    // itself.
                    ChildrenPickable = false;
                    AddChild(U.CenterSpot(Color.Black));
                    break;
                case DrawType.Selected:
                    AddRectangle(-20, -20, 40, 40);
                    Brush = U.SelectionBrush(SceneryObject);
                    Pen = Pens.Black;
                    ChildrenPickable = false;
                    AddChild(U.CenterSpot(Color.Black));
                    break;
            }
        }

        public override void SetColors()
        {
            Brush = Brushes.Transparent;
            Pen = Pens.Black;
        }

        #endregion
    }
}
