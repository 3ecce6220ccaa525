/*
 * Shows an NDB beacon as a circle surrounded by four concentric SYRITIACircle children. The
 * circles are sized for Airport design mode or enlarged for Approach mode, where the outline turns
 * magenta and the ident is added as a text label. Unlike the ILS shapes, the NDB is never rotated,
 * so Draw only undoes and reapplies the offset. SetColors only controls visibility, hiding the
 * beacon at night rather than recolouring it. Undo and redo pass through to the Ndb scenery object
 * first and then move currentState between the shape's stacks.
 */
using System;
using System.Drawing;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using UMD.HCIL.Piccolo.Nodes;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    /*
     * An NDB (extends SYRITIAShapeBase)
     */
    [Serializable]
    public class SYRITIANdb : SYRITIAShapeBase
    {

        #region Variables

        /// <summary>
        /// Readonly, so this shape stays bound to the Ndb it was built with.
        /// </summary>
        private readonly Ndb ndb;
        private SYRITIANdb currentState;

        #endregion

        #region Constructor(s)

        public SYRITIANdb(Ndb pNdb)
        {
            sceneryObject = pNdb;
            ndb = pNdb;
            displayName = pNdb.Name;
            // Links the Ndb back to this shape through Tag.
            pNdb.Tag = this;
            initialize();
        }

        private void initialize()
        {
            // The first Draw does not reverse an offset that was never set.
            drawn = false;
            IsDraggable = true;
            shapeType = ShapeType.Ndb;
            G.Layers.AssignLayer(this);
        }
        #endregion

        #region Methods

        public override void Do(bool cascade)
        {
            ndb.Do(true);
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        /// <summary>
        /// An empty undo stack makes this a no-op for both the Ndb and the shape.
        /// </summary>
        public override void Undo(bool cascade)
        {
            if (undoStack.Count > 0)
            {
                ndb.Undo(true);
                SaveState();
                redoStack.Push(currentState);
                currentState = (SYRITIANdb)(undoStack.Pop());
                RestoreState();
            }
        }

        public override void Redo(bool cascade)
        {
            if (redoStack.Count > 0)
            {
                ndb.Redo(true);
                SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIANdb)(redoStack.Pop());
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
            // Frequency uses "####.00", so 350 shows as "350.00". The range is followed by the
            // unit name from DefinedUnits.Distance.
            string d = string.Format("NDB\r\nIdent: {0}\r\nName: {1}\r\nFreq: {2}\r\nRange: {3} {4}",
                        ndb.Ident, ndb.NdbName, ndb.Frequency.ToString("####.00"), ndb.Range, DefinedUnits.Distance);
            return d;
        }

        public override string ShortName()
        {
            return "NDB " + ndb.Ident + " " + ndb.NdbName;
        }

        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);
            // Only the offset is undone before redrawing, because this shape never calls RotateBy.
            if (drawn)
            {
                ReverseOffset();
            }
            drawn = true;
            doDrawing(drawType);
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
                    int radius;
                    int step;
                    // The centre circle has a radius of 50 with rings every 20 in Airport mode,
                    // and 400 with rings every 160 in other modes.
                    if (SYRITIAEnvironment.DesignMode == SYRITIADesignMode.Airport)
                    {
                        radius = 50;
                        step = 20;
                    }
                    else
                    {
                        radius = 400;
                        step = 160;
                    }
                    Brush = Brushes.Transparent;
                    // Approach mode replaces this configured colour with magenta just below.
                    Pen = new Pen(G.ColorSettings.GetColor(SYRITIAColorType.NAVAID_NDB));
                    if (SYRITIAEnvironment.DesignMode == SYRITIADesignMode.Approach)
                    {
                        Pen = Pens.Magenta;
                        addApproachModeData();
                    }
                    // With child picking off, clicks on the rings go to the beacon node itself,
                    // which keeps the whole beacon draggable as one shape.
                    ChildrenPickable = false;
                    AddEllipse(-radius, -radius, radius * 2, radius * 2);
                    // Counts down from four steps, adding circles built with 80, 60, 40 and 20 in
                    // Airport mode, or 640, 480, 320 and 160 in Approach mode.
                    for (int i = step * 4; i > 0; i -= step)
                    {
                        // The rings share the beacon's current pen, so they turn magenta in
                        // Approach mode too.
                        PPath p = new SYRITIACircle(i, Brushes.Transparent, Pen);
                        AddChild(p);
                    }
                    break;
                case DrawType.Selected:
                    int radius1;
                    int step1;
                    if (SYRITIAEnvironment.DesignMode == SYRITIADesignMode.Airport)
                    {
                        radius1 = 50;
                        step1 = 20;
                    }
                    else
                    {
                        radius1 = 400;
                        step1 = 160;
                    }
                    // A selected beacon gets a solid fill: the locked colour when locked,
                    // otherwise the selected colour, both taken from the colour settings.
                    Brush = sceneryObject.LockStatus == LockStatus.Locked ? new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_LOCKED_ITEM)) : new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM));
                    Pen = new Pen(G.ColorSettings.GetColor(SYRITIAColorType.NAVAID_NDB));
                    if (SYRITIAEnvironment.DesignMode == SYRITIADesignMode.Approach)
                    {
                        Pen = Pens.Magenta;
                        addApproachModeData();
                    }
                    AddEllipse(-radius1, -radius1, radius1 * 2, radius1 * 2);
                    ChildrenPickable = false;
                    for (int i = step1 * 4; i > 0; i -= step1)
                    {
                        PPath p = new SYRITIACircle(i, Brushes.Transparent, Pen);
                        AddChild(p);
                    }
                    break;
                case DrawType.Night:
                    break;
            }
        }

        public override void SetColors()
        {
            // At night the whole beacon, rings and label included, is hidden instead of darkened.
            this.Visible = !G.Night;
        }

        private void addApproachModeData()
        {
            PText t = new PText
            {
                Text = ndb.Ident,
                Brush = null,
                Font = new Font("Arial", 150F),
                TextBrush = Brushes.Magenta
            };
            // Offset 400 right and 200 up from the centre, which places the label just outside the
            // 400-radius centre circle used in Approach mode.
            t.SetOffset(400, -200);
            this.AddChild(t);
        }

        #endregion
    }
}
