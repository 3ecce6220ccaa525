/*
 * Presents a runway start position as a draggable Piccolo node. The constructor ties the shape and
 * the record together through the record's Tag and assigns a layer. Undo and redo forward to the
 * record before swapping shape states between the two stacks. Draw builds a ring with a crosshair
 * and a marker, turns it to the start heading, then applies night visibility.
 */
namespace WelnoVex.AirportDesignEditor.Shapes
{
	using System;
	using System.Drawing;
	using Flightsim.Common;
	using Flightsim.Enumerations;
	using Enumerations;
	using Flightsim.Helpers;
	using Flightsim.Scenery.SceneryObject.AirportRecord;
	using Helpers;
	using UMD.HCIL.Piccolo;
	using UMD.HCIL.Piccolo.Nodes;
	using UMD.HCIL.Piccolo.Util;
	
	[Serializable]
	public class SYRITIAStart : SYRITIAShapeBase
	{
	    #region Variables

	    private Start			start;
		private SYRITIAStart		currentState;

	    #endregion Variables
        #region Construction
        public SYRITIAStart()
        {}

        public SYRITIAStart(Start pStart)
        {
            sceneryObject		= pStart;
            start				= pStart;
            displayName					= pStart.Name;
            pStart.Tag			= this;

            drawn				= false;
            IsDraggable			= true;
            shapeType			= ShapeType.Start;

            G.Layers.AssignLayer(this);
        }

        #endregion

        #region Undo/Redo
        public override void Do(Boolean cascade)
        {
            // Record history moves first, and a new action empties the redo stack, so redo can
            // only follow an undo.
            start.Do(true);
            SaveState();
            undoStack.Push(currentState);
            redoStack.Clear();
        }

        public override void Undo(Boolean cascade)
        {
            if(undoStack.Count > 0)
            {
                start.Undo(true);
                SaveState();
                // The state being left goes onto the redo stack before the popped undo entry
                // replaces it.
                redoStack.Push(currentState);
                currentState = (SYRITIAStart) undoStack.Pop();
                RestoreState();
            }
        }

        public override void Redo(Boolean cascade)
        {
            if(redoStack.Count > 0)
            {
                start.Redo(true);
                SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIAStart) redoStack.Pop();
                RestoreState();
            }
        }

        public override void SaveState()
        {
        }

        public override void RestoreState()
        {
        }
        #endregion

		#region Naming

		public override string Name()
		{
			String rt;
			
			rt = "Start";
			// The type passes through PascalCase formatting. The heading keeps four decimals, so
			// 45.5 shows as 045.5000.
			rt = rt + "\r\nType: " + FSFormat.PascalCase(Convert.ToString(start.StartType));
			rt = rt + "\r\nNumber: " + start.RunwayID;
			rt = rt + "\r\nHeading: " + start.Heading.ToString("000.0000");
			if (FSEnvironment.AirportIsSloped)
			{
				rt = rt + "\r\nAlt: " + start.Altitude.ToString("0.00") + DefinedUnits.Altitude.ToString().Substring(0, 1);
			}

			return rt;
		}
		
		public override string ShortName()
		{
			// The short label uses RunwayNumber, while Name shows RunwayID.
			return "Start " + FSFormat.PascalCase(Convert.ToString(start.RunwayNumber));
		}

		#endregion
		
		#region Drawing
		
		public override void Draw(DrawType drawType)
		{
			base.Draw(drawType);

			// The earlier rotation and offset are undone first because Piccolo transforms
			// accumulate; otherwise each redraw would add the heading again.
			if (drawn)
			{
				RotateBy(-currentHeading);
				ReverseOffset();
			}

			drawn = true;
			doDrawing(drawType);
			SetOffset();

			RotateBy(Convert.ToSingle(start.Heading));
			currentHeading = Convert.ToSingle(start.Heading);
			InvalidatePaint();
            // Runs after every draw type, so the node is hidden at night even when freshly drawn.
            SetColors();
        }

        public override void SetColors()
        {
            Visible = (!G.Night);
        }

        private void doDrawing(DrawType drawType)
		{
			switch (drawType)
			{
				default:
					break;

				case DrawType.Hidden:
					break;
				
				case DrawType.Normal:
					// A 50-unit ring centred on the origin, which gives a radius of 25.
					AddEllipse(-25, -25, 50, 50);
					Brush = Brushes.Transparent;
					Pen = Pens.Red;
					ChildrenPickable = false;

					PPath triangle = new SYRITIACircle(10, Brushes.Red, Pens.Red);
					// Moved to the top of the ring, so the later heading rotation carries it
					// around the ring to match the start's heading.
					triangle.TranslateBy(0, -25);
					AddChild(triangle);

					PPath horzLine = PPath.CreateLine(-5, 0, 5, 0);
					// The lines take the node's brush set just above, which is Transparent here;
					// the Selected case repeats this with its lock-dependent brush.
					horzLine.Brush = Brush;
					horzLine.Pen = new Pen(Brushes.Red, 0.5f);
					AddChild(horzLine);

					PPath vertLine = PPath.CreateLine(0, -5, 0, 5);
					vertLine.Brush = Brush;
					vertLine.Pen = new Pen(Brushes.Red, 0.5f);
					AddChild(vertLine);

					break;

				case DrawType.Selected:
					AddEllipse(-25, -25, 50, 50);
                    // Locked and unlocked selections get different fill colours from the colour
                    // settings.
                    Brush = sceneryObject.LockStatus == LockStatus.Locked ? new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_LOCKED_ITEM)) : new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM));
					Pen = Pens.Red;
					ChildrenPickable = true;
					
					PPath triangleS	= new SYRITIACircle(10, Brushes.Red, Pens.Red);
					triangleS.TranslateBy(0, -25);
					AddChild(triangleS);

					PPath horzLineS	= PPath.CreateLine(-5, 0, 5, 0);
					horzLineS.Brush	= Brush;
					horzLineS.Pen	= new Pen(Brushes.Red, 0.5f);
					AddChild(horzLineS);

					PPath vertLineS	= PPath.CreateLine(0, -5, 0, 5);
					vertLineS.Brush	= Brush;
					vertLineS.Pen	= new Pen(Brushes.Red, 0.5f);
					AddChild(vertLineS);

					SYRITIAHandle handle	= new SYRITIAHandle(layer, this);
					// The handle sits 10 units beyond the ring's top edge at -25.
					handle.OffsetBy(0, -35);
					AddChild(handle);
					handle.Draw(DrawType.Selected);
					break;
			}
		}
		
		#endregion
	}
}
