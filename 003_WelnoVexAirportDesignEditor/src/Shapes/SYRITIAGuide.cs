/*
 * Shows a guide scenery object as a line with optional end bars and an arrowhead, and passes undo
 * and redo on to the guide. Draw first reverses the previous rotation and offset. It then rebuilds
 * the geometry along the negative Y axis from the origin, and finally offsets and rotates the node
 * by the guide's heading. Lengths and widths given in feet are converted to meters before drawing.
 * In approach design mode the label shows the length in nautical miles.
 */
using System;
using System.Drawing;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using UMD.HCIL.Piccolo.Nodes;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIAGuide : SYRITIAShapeBase
    {
        #region Members

        /// <summary>
        /// This is the snapshot pushed onto the undo or redo stack. It changes only when a snapshot
        /// is popped from one of them.
        /// </summary>
        private SYRITIAGuide currentState;
        private Guide guide;
        /// <summary>
        /// DrawLines sets this value, and the selection handle reads it afterwards to place itself
        /// past the line's tip.
        /// </summary>
        private float lineLength;
        private float lineWidth;
        #endregion

        #region Constructors

        public SYRITIAGuide()
        {
            //need default constructor for serialization
        }

        public SYRITIAGuide(Guide pGuide)
        {
            sceneryObject = pGuide;
            guide = pGuide;
            displayName = guide.Name;
            guide.Tag = this;
            drawn = false;
            initialize();
        }

        private void initialize()
        {
            IsDraggable = true;
            shapeType = ShapeType.Guide;
            G.Layers.AssignLayer(this);
        }
        #endregion

        #region Properties

        #endregion

        #region Methods

        /// <summary>
        /// The guide applies its change, and then the current snapshot goes onto the undo stack.
        /// Clearing the redo stack means a new action discards anything that could have been
        /// redone.
        /// </summary>
        public override void Do(bool cascade)
        {
            guide.Do(true);
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        public override void Undo(bool cascade)
        {
            // Nothing happens when the undo stack is empty. Otherwise the guide undoes its own
            // change, the current snapshot moves to the redo stack, and the popped snapshot
            // becomes current.
            if (undoStack.Count > 0)
            {
                guide.Undo(true);
                SaveState();
                redoStack.Push(currentState);
                currentState = (SYRITIAGuide) undoStack.Pop();
                RestoreState();
            }
        }

        public override void Redo(bool cascade)
        {
            // This mirrors Undo: the current snapshot goes onto the undo stack, and the popped
            // redo snapshot becomes current.
            if (redoStack.Count > 0)
            {
                guide.Redo(true);
                SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIAGuide) redoStack.Pop();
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
            if (SYRITIAEnvironment.DesignMode == SYRITIADesignMode.Approach)
            {
                // The length is first converted to meters, then divided by 1852 meters per
                // nautical mile. For example, 60761 feet becomes about 18520 meters and shows as
                // 10.0 NM.
                double light = guide.Length;
                if (DefinedUnits.Dimension == DimensionUnits.Feet) light = light/3.28084f;
                light = light/1852; //light uses NM
                // The true heading is shown first. The magnetic heading follows; it adds the
                // airport's magnetic variation and passes the sum through FSMath.BoxBearing.
                return "Guide\r\nLength: " + light.ToString("##0.0") + " NM\r\n"
                       + "Heading: " + guide.Heading.ToString("000.0T") + " / "
                       + FSMath.BoxBearing(guide.Heading + SYRITIAEnvironment.AirportMagVar).ToString("000.0M");
            }
            else
                return "Guide\r\nLength: " + guide.Length.ToString("########0.0") + " " +
                       DefinedUnits.Dimension +
                       "\r\nHeading: " + guide.Heading.ToString("000.0 deg");
        }

        public override string ShortName()
        {
            return "Guide " + guide.Length.ToString("########0.0");
        }

        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);
            // On a redraw the earlier rotation and offset are reversed first, so transforms from
            // successive draws do not pile up.
            if (drawn)
            {
                RotateBy(-currentHeading);
                ReverseOffset();
            }
            drawn = true;
            DoDrawing(drawType);
            SetOffset();
            RotateBy((float) guide.Heading);
            // The heading is remembered so the next Draw can rotate back by exactly this amount.
            currentHeading = (float) guide.Heading;
            InvalidatePaint();
        }

        private void DoDrawing(DrawType drawType)
        {
            lineWidth = (float) guide.Width;
            // A width stored in feet is divided by 3.28084 to get meters.
            if (DefinedUnits.Dimension == DimensionUnits.Feet) lineWidth /= 3.28084f;
            switch (drawType)
            {
                case DrawType.Hidden:
                    break;
                case DrawType.Normal:
                    Pen = new Pen(guide.DisplayColor, lineWidth);
                    DrawLines();
                    break;
                case DrawType.Selected:
                    Brush = sceneryObject.LockStatus == LockStatus.Locked
                                ? DrawingHelper.SelectedLockedItemBrush
                                : DrawingHelper.SelectedUnlockedItemBrush;
                    Pen = new Pen(Brush, 0.5f);
                    DrawLines();
                    // DrawLines has just set lineLength, so the handle lands 5 units beyond the
                    // line's tip as a child of this guide.
                    var handle = new SYRITIAHandle(layer, this);
                    handle.OffsetBy(0, -(lineLength + 5));
                    AddChild(handle);
                    handle.Draw(DrawType.Selected);
                    break;
                case DrawType.Night:
                    break;
            }
        }

        private void DrawLines()
        {
            lineLength = (float) guide.Length;
            if (DefinedUnits.Dimension == DimensionUnits.Feet) lineLength /= 3.28084f;

            // The line runs from the origin up the negative Y axis. The heading rotation applied
            // after drawing turns it to the guide's direction.
            AddLine(0, -lineLength, 0, 0);
            //ends
            PPath l0 = PPath.CreateLine(-2, -lineLength, 2, -lineLength);
            PPath l1 = PPath.CreateLine(-2, 0, 2, 0);
            //arrow
            PPath a0 = PPath.CreateLine(-1.5f, -(lineLength - 3), 0, -lineLength);
            PPath a1 = PPath.CreateLine(1.5f, -(lineLength - 3), 0, -lineLength);

            // All four pieces share the current pen and brush, so they take the normal or selected
            // colors chosen in DoDrawing.
            l0.Pen = Pen;
            l1.Pen = Pen;
            a0.Pen = Pen;
            a1.Pen = Pen;

            l0.Brush = Brush;
            l1.Brush = Brush;
            a0.Brush = Brush;
            a1.Brush = Brush;

            // The end bars are 4 units wide and sit across both the tip and the origin. They are
            // left out when the guide sets NoEndBars.
            if (!guide.NoEndBars)
            {
                AddChild(l0);
                AddChild(l1);
            }
            // The arrowhead's sides start 3 units back from the tip and 1.5 units to each side. On
            // lines of 5 units or less the arrowhead is left out, so a 4-unit guide shows no
            // arrow.
            if (lineLength > 5)
            {
                AddChild(a0);
                AddChild(a1);
            }
        }

        #endregion
    }
}
