/*
 * Draws a taxiway sign record as a rectangle standing on a gray post line, with a small black
 * reference dot, rotated to the sign's heading. The rectangle's width comes from the sign size and
 * its height from a character count of the label; justification decides which side of the post it
 * sits on. Draw undoes the previous rotation and offset before redrawing, so transforms do not
 * build up. Selected style fills by lock status and adds a rotation handle; undo and redo are
 * passed on to the record.
 */
using System;
using System.Drawing;

using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Nodes;

using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;

using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Enumerations;
using AirportRecord = WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIATaxisign : SYRITIAShapeBase
    {
        private SYRITIATaxisign currentState;
        /// <summary>
        /// Reference dot drawn at the sign's origin; Draw creates a new one for each non-hidden
        /// draw.
        /// </summary>
        private PPath rp = new PPath();
        private AirportRecord.TaxiwaySign sign;

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public SYRITIATaxisign()
        {
            // Only the parameterless constructor builds the dot here; for record-backed signs Draw
            // creates it.
            CreateReferencePointShape();
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public SYRITIATaxisign(AirportRecord.TaxiwaySign sign)
        {
            sceneryObject = sign;
            this.sign = sign;

            displayName = sign.Name;
            // Tag points the record back at this shape.
            sign.Tag = this;

            drawn = false;
            IsDraggable = true;
            shapeType = ShapeType.Taxisign;

            G.Layers.AssignLayer(this);
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        private void CreateReferencePointShape()
        {
            // An ellipse at (-0.25, -0.25) with size 0.5 is a dot of diameter 0.5 centred on the
            // origin.
            rp = PPath.CreateEllipse(-0.25f, -0.25f, 0.5f, 0.5f);
            rp.Brush = Brushes.Black;
            rp.Pen = null;
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override void Do(bool cascade)
        {
            // The record handles the change first; then the state is pushed and redo history is
            // dropped, since a new action starts a new branch.
            sign.Do(true);

            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override void Redo(bool cascade)
        {
            // With nothing to redo, neither the record nor the stacks change.
            if (redoStack.Count <= 0) return;

            sign.Redo(true);
            SaveState();
            undoStack.Push(currentState);
            currentState = (SYRITIATaxisign) redoStack.Pop();

            RestoreState();
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override void RestoreState()
        {
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override void SaveState()
        {
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override void Undo(bool cascade)
        {
            // With nothing to undo, the call returns before anything changes.
            if (undoStack.Count <= 0) return;

            sign.Undo(true);
            SaveState();
            redoStack.Push(currentState);
            currentState = (SYRITIATaxisign) undoStack.Pop();

            RestoreState();
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);

            // Hidden draws get no reference dot.
            if (drawType != DrawType.Hidden)
            {
                CreateReferencePointShape();
                AddChild(rp);
            }

            // Undoing the last rotation and offset first keeps transforms from building up; a sign
            // drawn at 90 is turned back by -90 before the new heading is applied.
            if (drawn)
            {
                RotateBy(-currentHeading);
                ReverseOffset();
            }

            drawn = true;
            DoDrawing(drawType);
            // Offset comes before rotation, and the applied heading is stored so the next Draw can
            // undo it.
            SetOffset();
            RotateBy((float) sign.Heading);

            currentHeading = (float) sign.Heading;
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override bool HideWhenSmall()
        {
            // The sign is hidden when the zoom falls below 0.75.
            return G.CurrentZoom < 0.75f;
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override string Name()
        {
            var name = "Taxisign";
            name += "\r\nSize:   " + FSFormat.PascalCase(sign.Size.ToString());
            name += "\r\nJustify:  " + FSFormat.PascalCase(sign.Justification.ToString());
            // Heading is padded to three digits with one decimal place, so 45 shows as 045.0 deg.
            name += "\r\nHeading:  " + sign.Heading.ToString("000.0 deg");
            name += "\r\nIs Stock: " + sign.IsStock;

            return name;
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override void SetColors()
        {
            SetBrush(G.ColorSettings.GetColor(SYRITIAColorType.TAXISIGN), G.Night, G.NightDarkenFactor);
            // Both Normal and Selected styles use a thin black outline of width 0.05.
            Pen = new Pen(Brushes.Black, 0.05f);
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        public override string ShortName()
        {
            return "Sign " + sign.Label;
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        private void DoDrawing(DrawType drawType)
        {
            switch (drawType)
            {
                case DrawType.Hidden:

                    break;

                case DrawType.Normal:

                    drawSignRectangle();

                    SetColors();

                    // Children cannot be picked in Normal style; Selected style turns picking on
                    // so the rotation handle can be grabbed.
                    ChildrenPickable = false;
                    break;

                case DrawType.Selected:

                    drawSignRectangle();

                    // A locked sign takes the locked-item colour and an unlocked one the
                    // selected-item colour, in place of the normal sign colour.
                    Brush = sceneryObject.LockStatus == LockStatus.Locked ?
                        new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_LOCKED_ITEM)) :
                        new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM));

                    Pen = new Pen(Brushes.Black, 0.05f);

                    ChildrenPickable = true;

                    //add a handle to rotate the taxisign
                    var handle = new SYRITIAHandle(layer, this);
                    // The handle sits 7 units toward negative Y from the origin, and turns with
                    // the sign when the heading rotation is applied.
                    handle.OffsetBy(0, -7);
                    AddChild(handle);

                    handle.Draw(DrawType.Selected);

                    break;

                case DrawType.Night:

                    break;
            }
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        private void drawSignRectangle()
        {
            // A width of 1 remains if the sign size matches none of the cases; for example Y2
            // gives 0.61.
            float size = 1;

            switch (sign.Size)
            {
                case TaxiSignSize.Y1:
                    size = 0.46f;
                    break;

                case TaxiSignSize.Y2:
                    size = 0.61f;
                    break;

                case TaxiSignSize.Y3:
                    size = 0.76f;
                    break;

                case TaxiSignSize.Y4:
                    size = 1.22f;
                    break;

                case TaxiSignSize.Y5:
                    size = 0.76f;
                    break;
            }

            // Height is counted characters × width × 0.66; label A1 at size Y2 gives 2 × 0.61 ×
            // 0.66 ≈ 0.81.
            var yOffset = getSignWidth(sign.Label) * size * 0.66f;
            // The gray post runs from the origin up to the top of the rectangle, with a pen width
            // of 0.2.
            var pathNode = PPath.CreateLine(0, -yOffset, 0, 0);
            pathNode.Brush = Brushes.Transparent;
            pathNode.Pen = new Pen(Brushes.Gray, 0.2f);

            AddChild(pathNode);

            // LEFT justification puts the rectangle to the left of the post (x from -size to 0);
            // any other value puts it to the right (x from 0 to size).
            if (sign.Justification == TaxiSignJustification.LEFT)
            {
                AddRectangle(-size, -yOffset, size, yOffset);
            }
            else
            {
                AddRectangle(0, -yOffset, size, yOffset);
            }
        }

        //////////////////////////////////////////////////////////////////////////////////////////////////////
        private int getSignWidth(string label)
        {
            // Every character counts as 1 except l, m, i, r, u, [ and ]; for example [A] counts 1,
            // and an empty label counts 0, which gives a zero-height rectangle.
            var size = 0;
            var c = label.ToCharArray();

            foreach (var t in c)
            {
                switch (t)
                {
                    case 'l':
                    case 'm':
                    case 'i':
                    case 'r':
                    case 'u':
                    case '[':
                    case ']':
                        break;

                    default:
                        size += 1;
                        break;
                }
            }

            return size;
        }
    }
}
