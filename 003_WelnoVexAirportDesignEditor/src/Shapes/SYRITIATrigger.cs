/*
 * Wraps a fuel-trigger scenery object as a draggable map shape, drawn as a polygon rotated to the
 * object's heading. drawPoly builds the polygon by walking a fixed nesting of trigger, fuel
 * trigger and bias vertices and converting each vertex to canvas coordinates. Draw reverses the
 * old transform before redrawing. Do, Undo and Redo keep the scenery object's own history in step
 * with the inherited undo and redo stacks.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using UMD.HCIL.Piccolo;

using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryElement;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIATrigger : SYRITIAShapeBase
    {
        #region Data members

        // Scenery information
        private readonly SceneryObject trigger;

        // For undo/redo
        private SYRITIATrigger currentState;

        #endregion

        #region Constructor
        /// <summary>
        /// Leaves trigger null, yet Name, Draw and the do/undo methods dereference it.
        /// </summary>
        public SYRITIATrigger()
        {
            // Empty
        }

        /// <summary>
        /// Requires a non-null trigger, since its Name is read at once; Tag links the scenery
        /// object back to this shape.
        /// </summary>
        public SYRITIATrigger(SceneryObject trigger)
        {
            // Initialize scenery and object ID
            sceneryObject = trigger;
            this.trigger = trigger;
            displayName = trigger.Name;
            trigger.Tag = this;

            // Draw flags
            drawn = false;
            IsDraggable = true;

            // Color settings
            shapeType = ShapeType.FuelTrigger;
            G.Layers.AssignLayer(this);
        }
        #endregion

        #region Do/Undo/Redo/State

        #region Do
        /// <summary>
        /// Records the change on the scenery object, then starts a new branch: currentState is
        /// pushed and redo is cleared.
        /// </summary>
        public override void Do(bool cascade)
        {
            trigger.Do(true);
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }
        #endregion

        #region Undo
        public override void Undo(bool cascade)
        {
            if (undoStack.Count > 0)
            {
                trigger.Undo(true);
                SaveState();
                redoStack.Push(currentState);

                // Stack entries are cast to SYRITIATrigger, so only such instances or null may be
                // pushed.
                currentState = (SYRITIATrigger)undoStack.Pop();
                RestoreState();
            }
        }
        #endregion

        #region Redo
        public override void Redo(bool cascade)
        {
            if (redoStack.Count > 0)
            {
                trigger.Redo(true);
                SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIATrigger)redoStack.Pop();
                RestoreState();
            }
        }
        #endregion

        #region State
        public override void SaveState()
        {
            // Nothing to do here...
        }

        public override void RestoreState()
        {
            // Nothing to do here either
        }
        #endregion

        #endregion

        #region Hit testing
        public override string Name()
        {
            // The heading is formatted "000.0", so 270 shows as "270.0", and lines are joined by
            // \r\n.
            var s = "Fuel Trigger";
            s = s + "\r\nShows At: " + trigger.ImageComplexity;
            s = s + "\r\nHeading:  " + trigger.Heading.ToString("000.0");
            s = s + "\r\nIs Stock: " + trigger.IsStock;
            return s;
        }

        public override string ShortName()
        {
            return "Fuel Trigger";
        }
        #endregion

        #region Draw and color functions

        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);

            // Reversing the previous rotation and offset keeps repeated draws from accumulating
            // transforms.
            if (drawn)
            {
                RotateBy(-currentHeading);
                ReverseOffset();
            }

            drawn = true;

            doDrawing(drawType);

            SetOffset();
            RotateBy((float)trigger.Heading);
            currentHeading = (float)trigger.Heading;

            InvalidatePaint();
        }

        private void doDrawing(DrawType drawType)
        {
            // The polygon is built even for Hidden, so a trigger without the expected item nesting
            // throws on any draw.
            var v = drawPoly();
            switch (drawType)
            {
                case DrawType.Hidden:
                {
                    break;
                }
                case DrawType.Normal:
                {
                    AddPolygon(v);
                    SetColors();
                    ChildrenPickable = false;
                    break;
                }
                case DrawType.Selected:
                {
                    AddPolygon(v);
                    // A locked object uses the locked colour even while selected.
                    if (sceneryObject.LockStatus == LockStatus.Locked)
                    {
                        Brush = new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_LOCKED_ITEM));
                    }
                    else
                    {
                        Brush = new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM));
                    }
                    Pen = new Pen(Brushes.Orange, 1.5f);

                    ChildrenPickable = true;
                    var handle = new SYRITIAHandle(layer, this);
                    // The handle sits 25 units above the origin whatever the polygon's size.
                    handle.OffsetBy(0, -25);
                    AddChild(handle);
                    handle.Draw(DrawType.Selected);
                    break;
                }
            }
        }

        public override void SetColors()
        {
            // Requires a pen and brush
            SetBrush(G.ColorSettings.GetColor(SYRITIAColorType.TRIGGER), G.Night, G.NightDarkenFactor);
            // At night the pen is a darkened green at default width; by day it is plain green at
            // width 0.5.
            Pen = G.Night ? new Pen(ControlPaint.Dark(Color.Green, 0.5f)) : new Pen(Color.Green, 0.5f);
        }
        #endregion

        #region utilities
        /// <summary>
        /// Assumes the first item is a Trigger whose first item is a FuelTrigger made only of
        /// BiasVertex items; other data fails a cast or an index, and an empty vertex list yields
        /// an empty array.
        /// </summary>
        private PointF[] drawPoly()
        {
            // Find the first element in the trigger
            var temp1 = (Trigger)trigger.Items[0];
            var temp2 = (FuelTrigger)temp1.Items[0];
            var numVertices = temp2.Items.Count;
            var returnVal = new PointF[numVertices];
            for (var i = 0; i < numVertices; i++)
            {
                var v = (BiasVertex)temp2.Items[i];
                var bias_x = v.BiasX;
                var bias_z = v.BiasZ;
                if (DefinedUnits.Dimension == DimensionUnits.Meters)
                {
                    // Biases are taken as feet and converted to metres.
                    bias_x /= 3.28084f;
                    bias_z /= 3.28084f;
                }
                returnVal[i].X = (float)bias_x;
                // Z is negated into canvas Y, which grows downward, so positive Z draws upward:
                // BiasX 10 and BiasZ 20 give (10, -20), or about (3.05, -6.10) in metre mode.
                returnVal[i].Y = (float)-bias_z;
            }
            return returnVal;
        }
        #endregion
    }
}
