/*
 * Presents an airport helipad record as a draggable Piccolo node on the editor canvas. The
 * constructor links the shape and the record in both directions through the record's Tag, then
 * assigns the shape to a layer. Do, Undo and Redo forward to the record first, then move shape
 * states between the undo and redo stacks. Draw rebuilds the geometry for the requested draw type
 * and turns the node to the helipad heading.
 */
namespace WelnoVex.AirportDesignEditor.Shapes
{
	using System;
	using System.Drawing;
	using System.Windows.Forms;
	using Helpers;
	using Flightsim.Common;
	using Flightsim.Enumerations;
	using Flightsim.Helpers;
	using Flightsim.Scenery.SceneryObject.AirportRecord;
	using Enumerations;
	using UMD.HCIL.Piccolo;
	using UMD.HCIL.Piccolo.Nodes;
	using UMD.HCIL.Piccolo.Util;

	[Serializable]
	public class SYRITIAHelipad : SYRITIAShapeBase
	{
		#region Variable Declarations

		private readonly Helipad		helipad;
		private SYRITIAHelipad				currentState;

		#endregion
        #region Construction and Initialization
        public SYRITIAHelipad()
		{}

		public SYRITIAHelipad(Helipad pHelipad)
		{
			sceneryObject		= pHelipad;
			helipad				= pHelipad;
			displayName					= pHelipad.Name;
			// Back reference, so code holding only the record can reach its shape.
			pHelipad.Tag		= this;

			initialize();
		}

		private void initialize()
		{
			drawn				= false;
			IsDraggable			= true;
			shapeType			= ShapeType.Helipad;
			G.Layers.AssignLayer(this);
		}

		#endregion

		#region Undo/Redo
		public override void Do(Boolean cascade)
		{
			// The record's own history moves first, with cascade always passed as true. The shape
			// stacks then follow, and a new action discards anything still redoable.
			helipad.Do(true);
			SaveState();
			undoStack.Push(currentState);
			redoStack.Clear();
		}

		public override void Undo(Boolean cascade)
		{
			if(undoStack.Count > 0)
			{
				helipad.Undo(true);
				SaveState();
				redoStack.Push(currentState);
				currentState = (SYRITIAHelipad) undoStack.Pop();
				RestoreState();
			}
		}

		public override void Redo(Boolean cascade)
		{
			if(redoStack.Count > 0)
			{
				helipad.Redo(true);
				SaveState();
				undoStack.Push(currentState);
				currentState = (SYRITIAHelipad) redoStack.Pop();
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
			
			rt = "Helipad";
			rt = rt + "\r\nType:    " + helipad.HelipadType;
			rt = rt + "\r\nHeading: " + helipad.Heading.ToString("000.0");
			// Altitude appears only for sloped airports. Its unit suffix is the first letter of
			// the unit's enum name. The heading is zero-padded, so 7.5 shows as 007.5.
			if (FSEnvironment.AirportIsSloped)
			{
				rt = rt + "\r\nAlt: " + helipad.Altitude.ToString("0.00") + DefinedUnits.Altitude.ToString().Substring(0, 1);
			}

			return rt;
		}
		
		public override string ShortName()
		{
			return "Helipad " + helipad.HelipadType;
		}
		
		#endregion

		#region Drawing
		
		public override void Draw(DrawType drawType)
		{
			base.Draw(drawType);

			// Piccolo transforms accumulate, so a redraw first undoes the last rotation and
			// offset. Without this step, changing the heading from 90 to 120 would leave the node
			// turned 210 degrees instead of 120.
			if (drawn)
			{
				RotateBy(-currentHeading);
				ReverseOffset();
			}

			drawn = true;
			doDrawing(drawType);
			SetOffset();

			RotateBy(Convert.ToSingle(helipad.Heading));
			currentHeading = Convert.ToSingle(helipad.Heading);
			InvalidatePaint();
		}

		private void doDrawing(DrawType drawType)
		{
			Single width = Convert.ToSingle(helipad.Width);
			Single length = Convert.ToSingle(helipad.Length);
			
			// Dividing by the feet-per-metre factor turns feet into metres, so a width of 32.8084
			// draws as 10 units.
			if (DefinedUnits.Dimension == DimensionUnits.Meters)
			{
				width /= 3.28084f;
				length /= 3.28084f;
			}

			switch (drawType)
			{
				default:
					break;
				
				case DrawType.Hidden:
					break;
				
				case DrawType.Normal:
					AddRectangle(-width/2, -length/2, width, length);
					Brush = Brushes.Transparent;
					Pen = new Pen(Brushes.Black, 0.5f);
					ChildrenPickable = false;

					// Make a picture
					HelipadType he = helipad.HelipadType;
					PImage hPic = new PImage();
					// Unknown and Normal share one picture. A type with no case keeps the blank
					// image, and a load failure is swallowed, which leaves the blank image created
					// before the switch.
					try {
						switch(he)
						{
                            case HelipadType.Unknown:
							{
                                    hPic = new PImage(Application.StartupPath + @"\h0.jpg");
                                    break;
                            }

                            case HelipadType.Normal:
							{
                                    hPic = new PImage(Application.StartupPath + @"\h0.jpg");
                                    break;
                            }

                            case HelipadType.Mono:
						    {
                                    hPic = new PImage(Application.StartupPath + @"\h1.jpg");
                                    break;
						    }

                            case HelipadType.Simple:
                            {
                                    hPic = new PImage(Application.StartupPath + @"\h2.jpg");
                                break;
                            }

                            case HelipadType.ClosedOffshore:
							{
                                    hPic = new PImage(Application.StartupPath + @"\h3.jpg");
                                break;
							}
						}
					} catch {}

					// Zero sizes fall back to 5 only for the picture bounds. The rectangle above
					// was already added with its zero size.
					if (width == 0)
					{
						width = 5f;
					}
					if (length == 0)
					{
						length = 5f;
					}
					hPic.SetBounds(-width/2, -length/2, width, length);
					AddChild(hPic);

					SetColors();
					break;

				case DrawType.Selected:
					AddRectangle(-width/2, -length/2, width, length);
                    Brush = sceneryObject.LockStatus == LockStatus.Locked ? DrawingHelper.SelectedLockedItemBrush : DrawingHelper.SelectedUnlockedItemBrush;
					Pen = new Pen(Brushes.Orange, 1.5f);
					ChildrenPickable = true;

					if (length == 0)
					{
						length = 5;
					}
					SYRITIAHandle h	= new SYRITIAHandle(layer, this);
					// Places the handle 5 units beyond the top edge. A length of 40 puts it at y =
					// -25, and a zero length, taken as 5, puts it at -7.5.
					h.OffsetBy(0, -length/2-5);
					AddChild(h);
					h.Draw(DrawType.Selected);
					break;
				
				case DrawType.Night:
					break;
			}
		}

        public override void SetColors()
        {
            Visible = (!G.Night);
        }
        #endregion
    }
}
