/*
 * Presents a parking jetway as a draggable canvas shape: a scaled rectangle with two circular
 * towers, turned to the jetway's heading, plus a handle child when selected. Draw recomputes the
 * sizes from the jetway's Scale, undoes any earlier rotation and offset, draws at the origin, then
 * rotates by heading minus 90. Do, Undo and Redo forward to the jetway with cascade set and move
 * currentState snapshots between the undo and redo stacks; SaveState makes each snapshot with the
 * parameterless constructor. SetColors colours the towers that drawShape creates, so it runs after
 * drawShape.
 */
using System;
using System.Drawing;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Nodes;

namespace WelnoVex.AirportDesignEditor.Shapes
{
	/// <summary>
	/// SYRITIAJetway class. Creation date: (3/16/2009 7:13:50 PM)
	/// </summary>
    [Serializable]
    public class SYRITIAJetway : SYRITIAShapeBase

	{
        #region Private Fields

        /// <summary>
        /// Snapshot moved between undoStack and redoStack; SaveState replaces it with a fresh empty
        /// instance.
        /// </summary>
        private SYRITIAJetway currentState;
        private Jetway jetway;

        /// <summary>
        /// Sizes in metres, recomputed on every Draw from the jetway's Scale and shared by
        /// drawShape and the handle placement.
        /// </summary>
        private float width, length, radius;
        /// <summary>
        /// Tower circles, rebuilt by each drawShape call and coloured by SetColors.
        /// </summary>
        private PPath tower0, tower1;

        #endregion

        #region Constructors
        
        /// <summary>
		/// SYRITIAJetway parameterless constructor. Creation date: (3/16/2009 7:13:50 PM)
        /// </summary>
		public SYRITIAJetway() {}

		/// <summary>
		/// SYRITIAJetway constructor. Creation date: (3/16/2009 7:13:50 PM)
		/// </summary>
		/// <param name="pJetway">Parking Jetway</param>
		public SYRITIAJetway(Jetway pJetway) : base()
		{
			jetway = pJetway;
			sceneryObject = pJetway;

            // The display name joins the jetway name and the gate name with a space.
            displayName = jetway.Name + " " + pJetway.GateName;
            pJetway.Tag = this;

			Initialize();
		}

        /// <summary>
        /// Initialize method
        /// </summary>
        private void Initialize()
        {
            // With drawn false, the first Draw skips reversing a rotation that was never applied.
            drawn = false;
            IsDraggable = true;
            shapeType = ShapeType.Jetway;
            G.Layers.AssignLayer(this);
        }

        #endregion

        #region Overridden Inherited Methods

        /// <summary>
        /// Do method.
        /// </summary>
        /// <param name="cascade">True to cascade the operation.</param>
        public override void Do(bool cascade)
        {
            // Cascade true is always passed down, whatever the cascade argument is.
            jetway.Do(true);

            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        /// <summary>
        /// Undo method.
        /// </summary>
        /// <param name="cascade">True to cascade the operation.</param>
        public override void Undo(bool cascade)
        {
            // An empty undo stack leaves both the jetway and the shape unchanged.
            if (undoStack.Count > 0)
            {
                jetway.Undo(true);

                SaveState();
                redoStack.Push(currentState);
                // The present snapshot is already on redoStack, so a later Redo can bring it back.
                currentState = (SYRITIAJetway)undoStack.Pop();
                RestoreState();
            }
        }

        /// <summary>
        /// Redo method.
        /// </summary>
        /// <param name="cascade">True to cascade the operation.</param>
        public override void Redo(bool cascade)
        {
            if (redoStack.Count > 0)
            {
                jetway.Redo(true);

                SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIAJetway)redoStack.Pop();
                RestoreState();
            }
        }

        /// <summary>
        /// Save state method.
        /// </summary>
        public override void SaveState()
        {
            currentState = new SYRITIAJetway();
        }

        /// <summary>
        /// Restore state method.
        /// </summary>
        public override void RestoreState()
        {
        }

        /// <summary>
        /// Draw method.
        /// </summary>
        /// <param name="drawType">Draw Type.</param>
        public override void Draw(DrawType drawType)
        {
            base.Draw(drawType);
            if (drawn)
            {
                // Reverses the previous RotateBy(currentHeading - 90); a shape drawn at heading
                // 180 was turned by +90, so here it turns by -90 before redrawing.
                RotateBy(90 - currentHeading);
                ReverseOffset();
            }

            drawn = true;

            // Dividing by 3.28084 converts feet to metres: at Scale 1, width ≈ 2.74, length ≈
            // 22.86 and radius ≈ 2.29.
            width = (float)(9 * jetway.Scale / 3.28084f);
            length = (float)(75 * jetway.Scale / 3.28084f);
            radius = (float)(7.5 * jetway.Scale / 3.28084f);
            
            doDrawing(drawType);

            SetOffset();

            currentHeading = (float)jetway.Heading;

            // Mirrors the reversal above; a heading of 90 gives no rotation at all.
            RotateBy(currentHeading - 90);
            InvalidatePaint();
        }

        /// <summary>
        /// Name method.
        /// </summary>
        public override string Name()
        {
            // Name includes the parking number, while ShortName gives only the gate.
            return string.Format("Jetway {0} {1}", jetway.GateName, jetway.ParkingNumber);
        } //Name()

        /// <summary>
        /// ShortName method.
        /// </summary>
        /// <returns>Short name string.</returns>
        public override string ShortName()
        {
            return "Jetway " + jetway.GateName;
        }
        #endregion

        #region Private Methods
        private void drawShape()
        {
            ChildrenPickable = true;
            // The rectangle spans y from 2·radius − length to 2·radius (about −18.29 to 4.57 at
            // Scale 1) and is centred on x.
            AddRectangle(-width / 2, -length + radius*2, width, length);
            tower0 = PPath.CreateEllipse(-radius, - radius, radius * 2, radius * 2);
            // Only the first tower is marked pickable here.
            tower0.Pickable = true;
            // The second tower's centre sits 50 × Scale feet (≈15.24 m at Scale 1) up the negative
            // y axis, while the first tower is centred on the origin.
            tower1 = PPath.CreateEllipse(-radius, - (radius + 50 * (float)jetway.Scale / 3.28084f), radius * 2, radius * 2);
            AddChild(tower0);
            AddChild(tower1);

        }
        private void doDrawing(DrawType drawType)
        {
            switch (drawType)
            {
                case DrawType.Hidden:
                    break;
                case DrawType.Normal:
                    
                   drawShape();
                   SetColors();
                    break;
                case DrawType.Selected:


                    // Locked jetways get the locked brush and every other status gets the selected
                    // brush; this brush is set before drawShape, and SetColors is not called in
                    // this branch.
                    Brush = (jetway.LockStatus == Flightsim.Enumerations.LockStatus.Locked ? DrawingHelper.SYRITIALockedItemBrush : DrawingHelper.SYRITIASelectedItemBrush);
                    Pen = new Pen(Brushes.Black, 0.1f);
                    drawShape();

                    // A handle is placed 5 units beyond the far end of the rectangle, at -(length
                    // + 5).
                    SYRITIAHandle h = new SYRITIAHandle(layer, this);
                    h.OffsetBy(0, - (length+5));
                    AddChild(h);
                    h.Draw(DrawType.Selected);

                    break;
                // Night, like Hidden, draws nothing.
                case DrawType.Night:
                    break;
            }


        }
        public override void SetColors()
        {
            SetBrush(G.ColorSettings.GetColor(SYRITIAColorType.PARKING_JETWAY), G.Night, G.NightDarkenFactor);
            // The towers get the same colour and night darkening as the body.
            tower0.SetBrush(G.ColorSettings.GetColor(SYRITIAColorType.PARKING_JETWAY), G.Night, G.NightDarkenFactor);
            tower1.SetBrush(G.ColorSettings.GetColor(SYRITIAColorType.PARKING_JETWAY), G.Night, G.NightDarkenFactor);

            Pen = new Pen(Brushes.Black, 0.1f);
            // Both towers share the body's Pen object.
            tower0.Pen = Pen;
            tower1.Pen = Pen;


        }

        
        #endregion
	}
}
