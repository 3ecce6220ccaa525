/*
 * Shows a TACAN navaid on the canvas as a hexagon and links it to its Tacan scenery object for
 * naming, selection and undo. The constructor links the shape and the object both ways and assigns
 * a layer. Draw undoes the earlier offset on a redraw, builds the hexagon through doDrawing, sets
 * the offset again and invalidates the paint. The hexagon's size and pen depend on the design
 * mode. Do, Undo and Redo first forward to the Tacan and then move currentState between undoStack
 * and redoStack.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using UMD.HCIL.Piccolo.Nodes;
using UMD.HCIL.Piccolo.Util;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable()]
    public class SYRITIATacan : SYRITIAShapeBase
    {
        #region Private Members

        /// <summary>
        /// The same object as sceneryObject, typed as Tacan so its TACAN fields can be read.
        /// </summary>
        private readonly Tacan tacan;
        /// <summary>
        /// The entry moved between the undo and redo stacks; it starts as null.
        /// </summary>
        private SYRITIATacan currentState;
        /// <summary>
        /// delta is the half-width and half-height of the hexagon; delta1 is the x offset of its
        /// top and bottom corners.
        /// </summary>
        private float delta;
        private float delta1;
        private Pen currentPen;

        #endregion

        #region Constructors

        public SYRITIATacan(Tacan pTacan)
        {
            sceneryObject = pTacan;
            tacan = pTacan;
            displayName = pTacan.Name;
            // Tag points back to this shape, so code holding the Tacan can reach its drawing.
            pTacan.Tag = this;
            initialize();
        }

        #endregion

        #region Private Methods

        private void initialize()
        {
            // drawn starts false so the first Draw skips ReverseOffset.
            drawn = false;
            IsDraggable = true;
            shapeType = ShapeType.Tacan;
            G.Layers.AssignLayer(this);
        }

        #endregion

        /// <summary>
        /// The Tacan always gets cascade true, whatever the caller passed. The redo stack is
        /// cleared because a new action makes earlier redos stale.
        /// </summary>
        public override void Do(bool cascade)
        {
            tacan.Do(true);
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        /// <summary>
        /// With an empty undo stack nothing happens. Otherwise the Tacan undoes, the current entry
        /// goes onto the redo stack, and the top undo entry becomes current. Redo mirrors this with
        /// the stacks swapped.
        /// </summary>
        public override void Undo(bool cascade)
        {
            if (undoStack.Count > 0)
            {
                tacan.Undo(true);
                SaveState();
                redoStack.Push(currentState);
                currentState = (SYRITIATacan)undoStack.Pop();
                RestoreState();
            }
        }

        public override void Redo(bool cascade)
        {
            if (redoStack.Count > 0)
            {
                tacan.Redo(true);
                SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIATacan)redoStack.Pop();
                RestoreState();
            }
        }

        #region Public Methods

        public override void SaveState()
        {
        }

        public override void RestoreState()
        {}

        public override string Name()
        {
            // Builds a multi-line label with CRLF breaks; Range is followed by the distance unit
            // name.
            var s = string.Format("Tacan\r\nIdent: {0}\r\nName: {1}\r\nFreq: {2}\r\nRange: {3} {4}",
                                  tacan.TacanIdent, tacan.TacanName, tacan.Channel, tacan.Range,
                                  Flightsim.Common.DefinedUnits.Distance);
            return s;
        }

        public override string ShortName()
        {
            return "Tacan " + tacan.TacanIdent + " " + tacan.TacanName;
        }

        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);

            // ReverseOffset runs only on redraws, since no SetOffset has run before the first
            // Draw.
            if (drawn)
            {
                ReverseOffset();
            }

            drawn = true;

            doDrawing(drawType);

            SetOffset();

            InvalidatePaint();
        }

        #endregion

        #region Private Methods

        private void doDrawing(DrawType drawType)
        {
            // Airport mode uses delta 20 and delta1 12 with a thin blue pen. Other modes scale
            // both by 8 (160 and 96) and use a 2-wide cyan pen.
            if (SYRITIAEnvironment.DesignMode == SYRITIADesignMode.Airport)
            {
                delta = 20;
                delta1 = 12;
                currentPen = Pens.Blue;
            }
            else
            {
                delta = 160;
                delta1 = 96;
                currentPen = new Pen(Brushes.Cyan, 2);
            }

            switch (drawType)
            {
                case DrawType.Hidden:
                break;
                case DrawType.Normal:
                drawTacan();
                Brush = Brushes.Transparent;
                Pen = currentPen;
                ChildrenPickable = false;

                // Only Approach mode adds the ident label.
                if (SYRITIAEnvironment.DesignMode == SYRITIADesignMode.Approach)
                {
                    addApproachModeData();
                }
                break;
                case DrawType.Selected:
                drawTacan();

                // A locked object gets the locked-item fill; any other gets the selected-item
                // fill.
                if (sceneryObject.LockStatus == Flightsim.Enumerations.LockStatus.Locked)
                {
                    Brush = new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_LOCKED_ITEM));
                }
                else
                {
                    Brush = new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM));
                }

                // The selected outline ends up as currentPen, because the next assignment replaces
                // this pen.
                Pen = new Pen(G.ColorSettings.GetColor(SYRITIAColorType.NAVAID_NDB));
                Pen = currentPen;
                ChildrenPickable = false;

                if (SYRITIAEnvironment.DesignMode == SYRITIADesignMode.Approach)
                {
                    addApproachModeData();
                }
                break;
            }
        }

        private void drawTacan()
        {
            // In airport mode the corners are (-12,-20), (12,-20), (20,0), (12,20), (-12,20) and
            // (-20,0): a flat-topped hexagon 40 units wide and tall.
            var pList = new PointF[6];

            pList[0] = new PointF(-delta1, -delta);
            pList[1] = new PointF(delta1, -delta);
            pList[2] = new PointF(delta, 0);
            pList[3] = new PointF(delta1, delta);
            pList[4] = new PointF(-delta1, delta);
            pList[5] = new PointF(-delta, 0);

            AddPolygon(pList);

            Brush = Brushes.Transparent;
            Pen = currentPen;
        }

        #endregion

        public override void SetColors()
        {
            // The TACAN is shown only by day and hidden whenever G.Night is set.
            Visible = !G.Night;
        }

        private void addApproachModeData()
        {
            // The ident is drawn in large magenta Arial text placed at (400, -200) from the node.
            // Each call adds another text child.
            var ident = new PText
            {
                Text = tacan.TacanIdent,
                Brush = null,
                Font = new Font("Arial", 150),
                TextBrush = Brushes.Magenta
            };

            ident.SetOffset(400, -200);
            AddChild(ident);
        }
    }
}
