/*
 * Shows a flight-simulator effect on the editor canvas as a small triangle with its tip at the
 * object's origin, turned by the scenery object's heading. The wrapped SceneryObject holds the
 * Effect as its first item. Name, SetColors and EffectFileFound read that Effect to list its name,
 * parameters and stock flag, and to mark it in red when no matching file exists under
 * G.EffectsPath. Do, Undo and Redo first pass the change to the scenery object, then move
 * snapshots between the inherited undo and redo stacks.
 */
using System;
using System.Drawing;
using System.IO;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using UMD.HCIL.Piccolo;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIAEffect : SYRITIAShapeBase
    {
        private const float defaultArmLength = 15;
        private const float defaultArmWidth = 5;
        private Effect effect;

        private SYRITIAEffect currentState;

        private float defaultPenWidth = 0.005f;

        public SYRITIAEffect()
        {
        }

        public SYRITIAEffect(SceneryObject pEffect)
        {
            sceneryObject = pEffect;
            displayName = sceneryObject.Name;
            sceneryObject.Tag = this;
            initialize();
        }


        private void initialize()
        {
            drawn = false;
            IsDraggable = true;
            shapeType = ShapeType.Effect;
            Pen = new Pen(Color.Black, 0.1f);
            // The first item must be an Effect; an item of any other type makes this cast throw.
            effect = (Effect)sceneryObject.Items[0];
            G.Layers.AssignLayer(this);
        }

        public override void Do(bool cascade)
        {
            // The change is applied to the scenery object before it is recorded here, and clearing
            // the redo stack means a new action discards every step that was undone.
            sceneryObject.Do(true);
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        public override void Undo(bool cascade)
        {
            if (undoStack.Count > 0)
            {
                sceneryObject.Undo(true);
                // The current state goes onto the opposite stack before the popped entry becomes
                // current, so a later Redo or Undo can return to it.
                SaveState();
                redoStack.Push(currentState);
                currentState = (SYRITIAEffect)undoStack.Pop();
                RestoreState();
            }
        }

        public override void Redo(bool cascade)
        {
            if (redoStack.Count > 0)
            {
                sceneryObject.Redo(true);
                SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIAEffect)redoStack.Pop();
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
            string s = "Effect";
            s += "\r\nName:     " + effect.EffectName;
            s += "\r\nParms:    " + effect.EffectParameters;
            s += "\r\nIs Stock: " + effect.IsStock;
            if (!EffectFileFound)
            {
                s += "\r\nEFFECT FILE NOT FOUND";
            }
            return s;
        }

        public override string ShortName()
        {
            return "Effect";
        }

        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);
            // On a redraw, the previous rotation and offset are undone first so transforms don't
            // pile up; a heading of 90 and then 120 gives a net turn of 120, not 210.
            if (drawn)
            {
                RotateBy(-1 * currentHeading);
                ReverseOffset();
            }
            drawn = true;
            doDrawing(drawType);
            SetOffset();
            RotateBy((float) sceneryObject.Heading);
            // Kept so the next Draw can rotate back by exactly this amount, even if the heading
            // has changed since.
            currentHeading = (float) sceneryObject.Heading;
            InvalidatePaint();
        }

        private void doDrawing(DrawType drawType)
        {
            switch (drawType)
            {
                case DrawType.Hidden:
                    break;
                case DrawType.Normal:
                    AddPolygon(shape());
                    SetColors();
                    AddChild(U.CenterSpot(Color.Black));
                    break;
                case DrawType.Selected:
                    AddPolygon(shape());
                    Brush = U.SelectionBrush(sceneryObject);
                    AddChild(U.CenterSpot(Color.Black));
                    var handle = new SYRITIAHandle(layer, this);
                    handle.OffsetBy(0, -25);
                    AddChild(handle);
                    handle.Draw(DrawType.Selected);
                    break;
            }
        }

        public override void SetColors()
        {
            SetBrush(Color.LightBlue, G.Night, G.NightDarkenFactor);
            // A missing effect file shows as a red outline twice as wide as the normal black one.
            Pen = EffectFileFound ? new Pen(Color.Black, 0.5f) : new Pen(Color.Red, 1f);
        }


        private PointF[] shape()
        {
            // The first and last points are both the origin, which closes the outline; the base
            // runs from x = -5 to 5 at y = -15, giving a triangle 10 wide and 15 long.
            var poly = new PointF[4];
            poly[0] = new PointF(0, 0);
            poly[1] = new PointF(defaultArmWidth, -defaultArmLength);
            poly[2] = new PointF(-defaultArmWidth, -defaultArmLength);
            poly[3] = new PointF(0, 0);
            return poly;
        }

        public bool EffectFileFound
        {
            get
            {
                // Returns false without checking the disk when the path, the effect or its name is
                // null; otherwise it looks for a file named EffectName inside G.EffectsPath.
                if (G.EffectsPath == null)
                    return false;
                if (effect == null)
                    return false;
                if (effect.EffectName == null)
                    return false;
                return File.Exists(Path.Combine(G.EffectsPath, effect.EffectName));
            }
        }

        public bool EffectInList
        {
            get { return G.EffectsList.Contains(effect.EffectName); }
        }
    }
}
