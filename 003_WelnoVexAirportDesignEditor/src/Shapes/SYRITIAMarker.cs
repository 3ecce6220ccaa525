/*
 * Shows a marker scenery object as a small diamond turned to the marker's heading, and passes undo
 * and redo on to the marker itself. Draw reverses any earlier rotation and offset, rebuilds the
 * diamond, then offsets and rotates the node by the current heading. Normal drawing fills the
 * diamond purple, darkened at night. Selected drawing fills it with the configured locked or
 * selected color.
 */
using System;
using System.Drawing;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Helpers;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIAMarker : SYRITIAShapeBase
    {
        #region Members

        private readonly Flightsim.Scenery.SceneryObject.Marker marker;
        /// <summary>
        /// This is the snapshot moved between the undo and redo stacks. It is assigned only when a
        /// snapshot is popped from one of them.
        /// </summary>
        private SYRITIAMarker currentState;

        #endregion

        #region Constructors


        public SYRITIAMarker(Flightsim.Scenery.SceneryObject.Marker pMarker)
        {
            sceneryObject = pMarker;
            marker = pMarker;
            displayName = marker.Name;
            marker.Tag = this;
            initialize();
        }

        private void initialize()
        {
            // drawn starts false so that the first Draw skips reversing a rotation that was never
            // applied.
            drawn = false;
            IsDraggable = true;
            shapeType = ShapeType.Marker;
            // The pen is set once here; doDrawing changes only the brush.
            Pen = Pens.Black;
            G.Layers.AssignLayer(this);
        }

        #endregion

        #region Methods

        /// <summary>
        /// The marker applies its change, the current snapshot goes onto the undo stack, and the
        /// redo stack is cleared so that older redos are dropped.
        /// </summary>
        public override void Do(bool cascade)
        {
            marker.Do(true);
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        public override void Undo(bool cascade)
        {
            // This acts only when there is something to undo. The current snapshot moves to the
            // redo stack and the popped one becomes current; Redo below does the reverse.
            if (undoStack.Count > 0)
            {
                marker.Undo(true);
                SaveState();
                redoStack.Push(currentState);
                currentState = (SYRITIAMarker) undoStack.Pop();
                RestoreState();
            }
        }

        public override void Redo(bool cascade)
        {
            if (redoStack.Count > 0)
            {
                marker.Redo(true);
                SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIAMarker) redoStack.Pop();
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
            // The marker type's enum name is passed through FSFormat.PascalCase for display. The
            // heading is printed with three integer digits and one decimal.
            string s = "Marker\r\nType: " + FSFormat.PascalCase(marker.MarkerType.ToString())
                       + "\r\nIdent: " + marker.Ident
                       + "\r\nHeading: " + marker.Heading.ToString("000.0 deg");
            return s;
        }

        public override string ShortName()
        {
            return "Marker " + FSFormat.PascalCase(marker.MarkerType.ToString());
        }

        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);
            // Reversing the previous rotation and offset first keeps repeated draws from stacking
            // transforms.
            if (drawn)
            {
                RotateBy(-currentHeading);
                ReverseOffset();
            }
            drawn = true;
            doDrawing(drawType);
            SetOffset();
            RotateBy((float) marker.Heading);
            currentHeading = (float) marker.Heading;

            InvalidatePaint();
        }

        private void doDrawing(DrawType drawType)
        {
            switch (drawType)
            {
                case DrawType.Hidden:
                    break;
                case DrawType.Normal:

                    AddPolygon(makePoly());
                    SetColors();
                    break;
                case DrawType.Selected:
                    AddPolygon(makePoly());

                    // Locked markers get the locked-item color; all others get the selected-item
                    // color.
                    if (sceneryObject.LockStatus == LockStatus.Locked)
                        Brush = new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_LOCKED_ITEM));
                    else
                        Brush = new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM));

                    break;
                case DrawType.Night:
                    break;
            }
        }

        public override void SetColors()
        {
            // Purple is passed along with the night flag and the darken factor, so SetBrush
            // applies the night-mode adjustment.
            SetBrush(Color.Purple, G.Night, G.NightDarkenFactor);
        }

        private PointF[] makePoly()
        {
            // The diamond is 20 units long along X and 10 units across along Y, centred on the
            // origin. The heading rotation in Draw turns its long axis.
            var p = new PointF[4];
            p[0] = new PointF(0, -5);
            p[1] = new PointF(10, 0);
            p[2] = new PointF(0, 5);
            p[3] = new PointF(-10, 0);

            return p;
        }

        #endregion
    }
}
