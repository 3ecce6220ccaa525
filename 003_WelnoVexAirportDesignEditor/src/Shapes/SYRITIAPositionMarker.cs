/*
 * Wraps a PositionMarker scenery element as a draggable canvas shape and drawn as a red cross,
 * with each side holding the other (positionMarker.Tag points back to this shape). Do, Undo and
 * Redo first forward to the scenery object, then move state entries between the inherited undo and
 * redo stacks. Draw clears and re-adds the cross on each call, and in the Selected state it adds a
 * square halo whose colour depends on the lock status.
 */
using System;
using System.Drawing;
using System.Text;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using UMD.HCIL.Piccolo.Nodes;

namespace WelnoVex.AirportDesignEditor.Shapes {
    [Serializable]
    public class SYRITIAPositionMarker : SYRITIAShapeBase {
        /// <summary>
        /// Entry pushed onto the undo stack by Do; Undo and Redo swap it with the entry they pop.
        /// </summary>
        private SYRITIAPositionMarker currentState;
        private readonly PositionMarker positionMarker;
        private float penSize;

        public SYRITIAPositionMarker() {
        } //default constructor

        /// <summary>
        /// The same object is stored as the base sceneryObject and as positionMarker, and its Tag
        /// is pointed back at this shape.
        /// </summary>
        public SYRITIAPositionMarker(PositionMarker pPositionMarker) {
            sceneryObject = pPositionMarker;
            positionMarker = pPositionMarker;
            displayName = positionMarker.Name;
            positionMarker.Tag = this;
            initialize();
        } //end constructor

        private void initialize() {
            // Starting with drawn false makes the first Draw skip ReverseOffset.
            drawn = false;
            IsDraggable = true;
            shapeType = ShapeType.PositionMarker;
            G.Layers.AssignLayer(this);
        }

        #region SYRITIAShapeBase methods

        /// <summary>
        /// The scenery object is done first; pushing a new entry then clearing the redo stack stops
        /// an older redo from replaying after a fresh action.
        /// </summary>
        public override void Do(bool cascade) {
            positionMarker.Do(true); //do the scenery object
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        public override void Undo(bool cascade) {
            // With an empty undo stack nothing happens, not even on the scenery object.
            if (undoStack.Count > 0) {
                positionMarker.Undo(true); //undo the scenery object
                SaveState();
                redoStack.Push(currentState);
                currentState = (SYRITIAPositionMarker) undoStack.Pop();
                RestoreState();
            }
        }

        public override void Redo(bool cascade) {
            if (redoStack.Count > 0) {
                positionMarker.Redo(true); //redo the scenery object
                SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIAPositionMarker) redoStack.Pop();
                RestoreState();
            }
        }

        public override void SaveState() {
        }

        public override void RestoreState() {
        }

        /// <summary>
        /// Multi-line label that also lists the size keys, while ShortName returns only the first
        /// line.
        /// </summary>
        public override string Name() {
            var sb = new StringBuilder();
            sb.AppendLine("Position Marker");
            sb.AppendLine();
            sb.AppendLine("Z to decrease size");
            sb.AppendLine("Shift+Z to increase size");
            sb.AppendLine("Alt+Z to set default size");
            return sb.ToString();
        }

        public override string ShortName() {
            return "Position Marker";
        }

        public override void Draw(DrawType drawType) {
            base.Draw(drawType);
            // ReverseOffset runs only when an earlier Draw has set drawn, so it always follows a
            // SetOffset from that earlier call.
            if (drawn) {
                ReverseOffset();
            }
            drawn = true;
            doDrawing(drawType);
            SetOffset();
            InvalidatePaint();
        }

        #endregion #SYRITIAShapeBase methods

        private void doDrawing(DrawType drawType) {
            // Example: G.VertexSize 6 gives a pen 2 wide.
            penSize = G.VertexSize / 3f;
            switch (drawType) {
                // Hidden and Night add no lines, so the shape shows nothing in those modes.
                case DrawType.Hidden:
                    break;
                case DrawType.Normal:
                    Pen = new Pen(Brushes.Red, penSize);
                    drawLines(drawType);
                    break;
                case DrawType.Selected:
                    Pen = new Pen(Brushes.Red, penSize);
                    drawLines(drawType);
                    break;
                case DrawType.Night:
                    break;
            }
        }

        private void drawLines(DrawType drawType) {
            // Example: G.VertexSize 4 gives size 10, so both arms of the cross run from -10 to 10
            // about the origin.
            float size = G.VertexSize*2.5f;
            AddLine(0, -size, 0, size);
            AddLine(0, size, 0, 0);
            AddLine(-size, 0, size, 0);
            Brush = null;

            ChildrenPickable = true;
            if (drawType == DrawType.Selected) {
                // Square of side 2*size centred on the origin, e.g. size 10 spans (-10,-10) to
                // (10,10).
                var halo = PPath.CreateRectangle(-size, -size, size*2, size*2);
                halo.Brush = null;

                if (sceneryObject.LockStatus == LockStatus.Locked) {
                    halo.Pen = new Pen(new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_LOCKED_ITEM)), penSize);
                } else {
                    halo.Pen = new Pen(new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM)), penSize);
                }
                AddChild(halo);
            }
        }
    }
}
