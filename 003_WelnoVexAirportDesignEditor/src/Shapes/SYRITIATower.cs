/*
 * Wraps an airport tower record as a draggable canvas shape, drawn as a small circle with a red
 * "T" in it. The constructor links the record and the shape both ways, through sceneryObject and
 * the record's Tag, and then assigns a layer. Do, Undo and Redo first forward to the record with
 * cascade true, then move currentState between the inherited undo and redo stacks. Draw rebuilds
 * the image on each call and picks the look by DrawType, with SetColors giving the normal fill and
 * outline by day or night.
 */
using System;
using System.Drawing;
using System.Xml.Serialization;
using WelnoVex.AirportDesignEditor.Enumerations;

using UMD.HCIL.Piccolo.Nodes;
using WelnoVex.AirportDesignEditor.Forms;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using AirportRecord = WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.AirportDesignEditor.Helpers;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIATower : SYRITIAShapeBase
    {
        SYRITIATower currentState;
        private AirportRecord.Tower tower;

        public SYRITIATower()
        {

        }

        /// <summary>
        /// Setting Tag lets the record reach its shape; AssignLayer runs last, once sceneryObject,
        /// displayName and shapeType are set.
        /// </summary>
        public SYRITIATower(AirportRecord.Tower tower)
        {
            sceneryObject = tower;
            this.tower = tower;
            displayName = tower.Name;
            tower.Tag = this;
            drawn = false;
            IsDraggable = true;
			shapeType = ShapeType.Tower;
            G.Layers.AssignLayer(this);
        }

        /// <summary>
        /// The cascade argument is not used, and the record always gets true. A new action clears
        /// the redo stack, so redo history ends with the last Undo.
        /// </summary>
        public override void Do(bool cascade)
        {
            tower.Do(true);
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        public override void Undo(bool cascade)
        {
            // When the undo stack is empty nothing happens, and the record is not told either.
            if (undoStack.Count > 0)
            {
                tower.Undo(true);
                SaveState();
                redoStack.Push(currentState);
                currentState = (SYRITIATower)undoStack.Pop();
                RestoreState();
            }

        }

        public override void Redo(bool cascade)
        {
            if (redoStack.Count > 0)
            {
                tower.Redo(true);
                SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIATower)redoStack.Pop();
                RestoreState();
            }
        }

        public override void SaveState()
        {

        }

        public override void RestoreState()
        {

        }


        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);

            // On the first call drawn is false, so ReverseOffset is skipped; every later call runs
            // it before drawing again.
            if (drawn)
            {   
                //remove the old image
                ReverseOffset();
            }
            drawn = true;

            doDrawing(drawType);

            //set the new offset
            SetOffset();
            InvalidatePaint();
        }

        private void doDrawing(DrawType drawType)
        {
            switch (drawType)
            {
                case DrawType.Hidden:
                    break;
                case DrawType.Normal:
                    // A circle 20 units across, centred on the shape's origin, spanning -10 to 10
                    // on both axes.
                    AddEllipse(-10f, -10f, 20f, 20f);
                    SetColors();
                    ChildrenPickable = false;

					//put the thingie in the middle to make the ellipse look more 'realistic'
					PText t = new PText("T");
					t.TextBrush=Brushes.Red;
					// Moves the letter up and left by about half its size so it sits near the
					// centre of the circle.
					t.TranslateBy(-8, -7);
					AddChild(t);

					break;
                case DrawType.Selected:
                    AddEllipse(-10f, -10f, 20f, 20f);
                    // A locked tower is filled with the locked-item colour, any other with the
                    // selected-item colour.
                    Brush = sceneryObject.LockStatus == Flightsim.Enumerations.LockStatus.Locked ? new System.Drawing.SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_LOCKED_ITEM)) : new System.Drawing.SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM));
                    Pen = System.Drawing.Pens.Pink;
                    ChildrenPickable = false;
					t = new PText("T");
					t.TextBrush = Brushes.Red;
					t.TranslateBy(-8, -7);
					AddChild(t);
					break;
                // Hidden and Night add no geometry.
                case DrawType.Night:
                    break;
            }

        }

        public override void SetColors()
        {
            //set the tower brush (darkened at night) and the outline pen
			SetBrush(G.ColorSettings.GetColor(SYRITIAColorType.TOWER), G.Night, G.NightDarkenFactor);
			Pen = G.Night ? Pens.BlueViolet : Pens.Pink;
		}


    }
}
