/*
 * Shows a windsock scenery object as a draggable circle with a red W label. At construction the
 * shape is linked both ways with its scenery object through Tag and assigned to a layer. Draw
 * reverses the last offset, rebuilds the geometry for the requested draw type, then reapplies the
 * offset; no heading rotation is applied. Do, Undo and Redo forward to the scenery object and move
 * state values between the inherited undo and redo stacks.
 */
using System;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using UMD.HCIL.Piccolo.Nodes;
using Brushes = System.Drawing.Brushes;
using Pens = System.Drawing.Pens;
using SolidBrush = System.Drawing.SolidBrush;


namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIAWindsock : SYRITIAShapeBase
    {
        #region Fields
        private SYRITIAWindsock currentState;
        private SceneryObject windsock;
        #endregion Fields


        #region Constructors

        public SYRITIAWindsock() { }

        /// <summary>
        /// Sets up the same state as SYRITIALibraryObject.Initialize, but without the draw-properties
        /// flag or any data load.
        /// </summary>
        public SYRITIAWindsock(SceneryObject windsock)
        {
            sceneryObject      = windsock;
            this.windsock      = windsock;
            displayName                 = windsock.Name;
            windsock.Tag       = this;
            drawn              = false;
            IsDraggable        = true;
            shapeType          = ShapeType.Windsock;
			G.Layers.AssignLayer(this);
        }

        #endregion Constructors

        #region Methods
        #region Public Methods

        /// <summary>
        /// Runs the scenery change first; pushing state then clears redo, so a new action drops the
        /// redo history.
        /// </summary>
        public override void Do(bool cascade)
        {
            windsock.Do(true);
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        /// <summary>
        /// No-op on an empty undo stack; otherwise the current value moves to redo and the popped
        /// one replaces it.
        /// </summary>
        public override void Undo(bool cascade)
        {
            if (undoStack.Count > 0)
            {
                windsock.Undo(true);
                SaveState();
                redoStack.Push(currentState);
                currentState = (SYRITIAWindsock)undoStack.Pop();
                RestoreState();
            }
        }

        /// <summary>
        /// Mirror of Undo, taking from the redo stack and pushing onto undo.
        /// </summary>
        public override void Redo(bool cascade)
        {
            if (redoStack.Count > 0)
            {
                windsock.Redo(true);
                SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIAWindsock)redoStack.Pop();
                RestoreState();
            }
        }

        public override void SaveState()
        {
        }

        public override void RestoreState()
        {
        }

        /// <summary>
        /// Heading uses the 000.0 pattern, so 7 shows as 007.0.
        /// </summary>
        public override string Name()
        {
            string sData = "Windsock";
            sData += "\r\nFile      " + windsock.SourceFile;
            sData += "\r\nHeading:  " + windsock.Heading.ToString("000.0");
            sData += "\r\nIs Stock: " + windsock.IsStock;

            return sData;
        }

        public override string ShortName()
        {
            return "Windsock";
        }

        /// <summary>
        /// Unlike the library object, only the offset is reversed, because this shape is never
        /// rotated.
        /// </summary>
        public override  void Draw(DrawType drawType)
        {
            base.Draw(drawType);

            if (drawn)
                ReverseOffset();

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
                {
                    break;
                }
                case DrawType.Normal:
                {
                    // Circle of diameter 20 centered on the origin; the W label is shifted by (-8,
                    // -7).
                    AddEllipse(-10, -10, 20, 20);
                    SetColors();
                    // Children are not pickable, so picking hits the circle rather than the label.
                    ChildrenPickable = false;
                    PText p = new PText("W") {TextBrush = Brushes.Red};
                    p.TranslateBy(-8, -7);
                    AddChild(p);
                    break;
                }
                case DrawType.Selected:
                {
					AddEllipse(-10, -10, 20, 20);

					// The fill color comes from the color settings, using the locked color when
					// the scenery object is locked and the selected color otherwise.
					Brush = sceneryObject.LockStatus == LockStatus.Locked ? 
						new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_LOCKED_ITEM)) : 
						new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM));

					Pen                 = Pens.Pink;
                    ChildrenPickable    = false;
                    PText p             = new PText("W") {TextBrush = Brushes.Red};
                    p.TranslateBy(-8, -7);
                    AddChild(p);
                    break;
                }
                case DrawType.Night:
                {
                    break;
                }
            }
        }

        public override void SetColors()
        {
            // Fill uses the windsock color with the night darkening applied; the pen is
            // blue-violet at night and pink otherwise.
            SetBrush(G.ColorSettings.GetColor(SYRITIAColorType.WINDSOCK), G.Night, G.NightDarkenFactor);
            Pen = G.Night ? Pens.BlueViolet : Pens.Pink;
        }
        #endregion Public Methods
    
        #endregion Methods
    }
}
