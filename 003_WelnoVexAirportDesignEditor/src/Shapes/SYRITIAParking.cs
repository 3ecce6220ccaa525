/*
 * Shows one taxiway parking record as a Piccolo shape on the editor canvas. The constructor links
 * the record and the shape to each other. Draw rebuilds the circle, direction triangle and labels
 * from the record's radius, heading and type. Name and ShortName build display text from the same
 * record. Do, Undo and Redo forward to the record and keep snapshots of the item list, held in
 * spare SYRITIAParking instances, on the inherited stacks.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;

using UMD.HCIL.Piccolo;
using UMD.HCIL.Piccolo.Nodes;

using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Common;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using AirportRecord = WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;

namespace WelnoVex.AirportDesignEditor.Shapes
{
    [Serializable]
    public class SYRITIAParking : SYRITIAShapeBase
    {
        /// <summary>
        /// Supplies the fill colour for ordinary parkings, looked up by the first airline code.
        /// </summary>
        private readonly SYRITIAParkingSpecHandler airlineSettings;
        /// <summary>
        /// The scenery record this shape shows; the constructor also stores it in the base
        /// sceneryObject field.
        /// </summary>
        private readonly AirportRecord.TaxiwayParking taxiParking;

        /// <summary>
        /// Snapshot holder for undo and redo; only its Items list is read back.
        /// </summary>
        private SYRITIAParking currentState;

        private Color fillColor;
        private float drawRadius;
        /// <summary>
        /// Heading triangle, rebuilt on each draw and recoloured by SetColors, so it must exist
        /// before SetColors runs.
        /// </summary>
        private PPath direction;

        public Color FillColor
        {
            get
            {
                return fillColor;
            }
            set
            {
                fillColor = value;
            }
        }

        public SYRITIAParking()
        {
        }

        public SYRITIAParking(AirportRecord.TaxiwayParking pTaxiParking, SYRITIAParkingSpecHandler pAirlineSettings)
            : base()
        {
            sceneryObject = pTaxiParking;
            taxiParking = pTaxiParking;
            // The label combines name and index, e.g. a parking named A with index 3 gives "A
            // [3]".
            displayName = string.Format("{0} [{1}]", taxiParking.Name, taxiParking.Index);
            Index = pTaxiParking.Index;
            // Back-reference from the record to its shape.
            taxiParking.Tag = this;

            airlineSettings = pAirlineSettings;

            initialize();
        }

        private void initialize()
        {
			drawn = false;
			IsDraggable = true;
			hasDrawProperties = true;
            shapeType = ShapeType.Parking;

			// The layer is assigned only after the flags and shape type above are set.
			G.Layers.AssignLayer(this);
        }

        /// <summary>
        /// Applies the record's change, then snapshots the items and pushes the snapshot; every new
        /// action empties the redo stack.
        /// </summary>
        public override void Do(bool cascade)
        {
            taxiParking.Do(true);
            SaveState();
            undoStack.Push(currentState);
			redoStack.Clear();
        }

		public override void Undo(bool cascade)
		{
			if (undoStack.Count <= 0) return;

			taxiParking.Undo(true);
			// The current items go onto the redo stack before the popped undo snapshot is copied
			// back into this shape.
			SaveState();
			redoStack.Push(currentState);
			currentState = (SYRITIAParking)undoStack.Pop();
			RestoreState();
		}

		public override void Redo(bool cascade)
		{
			if (redoStack.Count <= 0) return;

			taxiParking.Redo(false);
			// Mirror of Undo: the current items go onto the undo stack and the popped redo
			// snapshot is restored.
			SaveState();
			undoStack.Push(currentState);
			currentState = (SYRITIAParking)redoStack.Pop();
			RestoreState();
		}

        public override void SaveState()
        {
            // A blank instance from the parameterless constructor serves only as a container for
            // the item list.
            currentState = new SYRITIAParking();
            currentState.Items.AddRange(items);
        }

        public override void RestoreState()
        {
            // Replaces this shape's items with the snapshot's items; the snapshot's own list is
            // left as it is.
            items.Clear();
            items.AddRange(currentState.items);
        }

        public override void Draw(DrawType drawType)
        {
			base.Draw(drawType);

			drawRadius = (float)taxiParking.Radius;

			// On a redraw the node still carries the last heading rotation and offset, so both are
			// undone first; otherwise each redraw would add the heading again.
			if (drawn)
			{
				this.RotateBy(-currentHeading);
				ReverseOffset();
			}
			drawn = true;

			doDrawing(drawType);
                
			SetOffset();
			// The heading is recorded so the next redraw can rotate back by this exact amount.
			currentHeading = (float)taxiParking.Heading;
			this.RotateBy((float)taxiParking.Heading);
			InvalidatePaint();
        }

        public override string Name()
        {
            string Text = "Parking\r\nType: " + FSFormat.PascalCase(taxiParking.ParkingType.ToString()) + 
				"\r\nName: " + FSFormat.PascalCase(taxiParking.ParkingName.ToString());

			if (taxiParking.Number != 0)
			{
				// A zero number is left out; otherwise the number follows with a leading space.
				Text = Text + "\r\nNumber: " + taxiParking.Number.ToString(" ####");
			}
                
			double dRadius = taxiParking.Radius;
			// The multiplication turns meters into feet, e.g. 10 m gives 32.81, and is applied only
			// when the parking units setting is not meters.
			if (DefinedUnits.Parking != ParkingUnits.meters)
			{
                //convert to feet
                dRadius *= 3.28083992004395f;
			}
			Text = Text + "\r\nRadius: " + dRadius.ToString("###.0#") + " " + DefinedUnits.Parking.ToString();
                
			if (taxiParking.AirlineCodes.Length > 0)
			{
				string[] strings = taxiParking.AirlineCodes.Split(',');
				string sAirlines = string.Empty;
                // With five codes or fewer, the stored string is shown as it is; with six or more,
                // the first five are joined by spaces and marked as cut, e.g. "A,B,C,D,E,F" gives
                // "A B C D E ... ".
                if (strings.Length < 6)
                {
                    sAirlines = taxiParking.AirlineCodes;
                }
                else
                {
                    for (int i = 0; i < 5; i++)
                    {
                        sAirlines = sAirlines + strings[i] + " ";
                    }
                    sAirlines += "... ";
                }

				Text = Text + "\r\nAirlines: " + sAirlines;
			}

			Text = Text + "\r\nIndex: " + Index.ToString();
			// For FS9 targets, an index above 254 together with any airline codes adds a warning
			// line; drawing marks the same case with a red circle.
			if (FSEnvironment.TargetVersion == FSVersion.FS9 && Index > 254 && taxiParking.AirlineCodes != string.Empty)
			{
				Text += "\r\nIndex/Airline Codes Error!";
			}

            if (FSEnvironment.AirportIsSloped)
            {
                // The altitude unit is shown as the first letter of the unit's enum name.
                Text = Text + "\r\nAlt: " + taxiParking.Altitude.ToString("0.00") + DefinedUnits.Altitude.ToString().Substring(0, 1);
            }
                
            return Text;
        }

        public override string ShortName()
        {
            // Compact label such as "Parking <name> #12"; the number is left out when it is zero.
            string Text = "Parking " + FSFormat.PascalCase(taxiParking.ParkingName.ToString());
            
            if (taxiParking.Number != 0) 
			{
				Text = Text + " #" + taxiParking.Number.ToString("####");
			}

			return Text;
        }

		private void doDrawing(DrawType drawType)
        {
			switch (drawType)
			{
				// Hidden and Night add no shapes here beyond what base.Draw does.
				case DrawType.Hidden:
					break;
				case DrawType.Normal:
					drawingHelper();
					if (FSEnvironment.TargetVersion == FSVersion.FS9 && Index > 254 && taxiParking.AirlineCodes != string.Empty)
					{
    					this.AddChild(errorCircle(drawRadius));
					}
					break;
				case DrawType.Selected:
					drawSelected();
					break;
				case DrawType.Night:
					break;
				default:
					break;
			}
        }
            
        private void drawSelected()
        {
            ParkingType ePT = taxiParking.ParkingType;

			Pen = null;

			// Locked records get the locked colour and others the selection colour; the pen is
			// cleared, so the ellipse has no outline.
			Brush = sceneryObject.LockStatus == LockStatus.Locked ?
				new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_LOCKED_ITEM)) :
				new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM));

			direction = SYRITIAShapeHelper.Triangle(drawRadius / 4, drawRadius * 0.7f, false, Brushes.Green);

			AddEllipse(-drawRadius, -drawRadius, drawRadius * 2, drawRadius * 2);
			// Children stay pickable while the shape is selected, so the handle added below can be
			// grabbed.
			ChildrenPickable = true;
			AddChild(direction);

			PPath line = PPath.CreateLine(0, -drawRadius, 0, drawRadius);
				line.Pen = new Pen(Brushes.Green, 0.5f);
			AddChild(line);

			PPath line2 = PPath.CreateLine(-drawRadius / 2, 0, drawRadius / 2, 0);
				line2.Pen = new Pen(Brushes.Green, 0.5f);
			AddChild(line2);

			SYRITIAHandle h = new SYRITIAHandle(layer, this);
				// Places the handle 11 units beyond the circle's top edge.
				h.OffsetBy(0, -drawRadius - 11);
				AddChild(h);
				h.Draw(DrawType.Selected);

			if (FSEnvironment.TargetVersion == FSVersion.FS9 && Index > 254 && taxiParking.AirlineCodes != string.Empty)
			{
				this.AddChild(errorCircle(drawRadius));
			}
        }

		private PPath errorCircle(float radius)
		{
			// A red ring with a transparent fill, the same size as the parking circle, drawn over
			// it as a warning.
			PPath p = PPath.CreateEllipse(-radius, -radius, radius * 2, radius * 2);
				p.Pen = new Pen(Brushes.Red, 1.5f);

			p.Brush = Brushes.Transparent;

			return p;
		}

        public void DrawGateNumber()
        {
			PText text = new PText(taxiParking.Number.ToString())
			{
				Brush = Brushes.Transparent,
				Font = new Font("Arial", 15f),
				TextBrush = Brushes.Red
			};
			// Rotating by the negative heading cancels the rotation Draw gives the node, so the
			// text reads upright; it is then centred horizontally, with the number at -2.5 and the
			// name above it at -7.5.
			text.RotateBy(-(float)taxiParking.Heading);
			text.TranslateBy(-(text.Bounds.Width / 2), -2.5f);
			AddChild(text);

			text = new PText(taxiParking.ParkingName.ToString())
			{
				Brush = Brushes.Transparent,
				Font = new Font("Arial", 5f),
				TextBrush = Brushes.Red
			};
			text.RotateBy(-(float)taxiParking.Heading);
			text.TranslateBy(-(text.Bounds.Width / 2), -7.5f);
			AddChild(text);
        }

        public void DisplayAltitude()
        {
			PText text = new PText(taxiParking.Altitude.ToString("0.0") + DefinedUnits.Altitude.ToString().Substring(0, 1))
			{
				Brush = Brushes.Black,
				Font = G.AltitudeFont,
				TextBrush = Brushes.Yellow
			};

			// Uses the same counter-rotation and centring as the gate number.
			text.RotateBy(-(float)taxiParking.Heading);
			text.TranslateBy(-(text.Bounds.Width / 2), -2.5f);
			AddChild(text);
        }

		private void drawingHelper()
		{
			// The triangle must be created here, before SetColors recolours it.
			switch (taxiParking.ParkingType)
			{
				case ParkingType.FuelTruck:
					direction = SYRITIAShapeHelper.Triangle(drawRadius / 4, drawRadius * 0.7f, false, Brushes.Green);
					break;
				case ParkingType.VehicleTruck:
					direction = SYRITIAShapeHelper.Triangle(drawRadius / 4, drawRadius * 0.7f, false, Brushes.Magenta);
					break;
				default:
				{
					string[] aLines = taxiParking.AirlineCodes.Split(',');
					string sLine = (aLines.Length == 0) ? "..." : aLines[0].Trim();

					direction = SYRITIAShapeHelper.Triangle(drawRadius / 4, drawRadius * 0.7f, false, Brushes.Green);
					break;
				}
			}

			SetColors();

			AddEllipse(-drawRadius, -drawRadius, drawRadius * 2, drawRadius * 2);
			// Children are not pickable in normal mode, so clicks go to the parking itself.
			ChildrenPickable = false;
			AddChild(direction);

			if (G.ParkingDrawProperties.ShowParkingNumber)
			{
				DrawGateNumber();
			}

			if (FSEnvironment.AirportIsSloped && G.ShowSlopeAltitudes) DisplayAltitude();
		}

		public override void SetColors()
		{
			Pen = null;
			// Fuel and vehicle parkings use fixed colours; every colour passes through the night
			// flag and darken factor.
			switch (taxiParking.ParkingType)
			{
				case ParkingType.FuelTruck:
					SetBrush(G.ColorSettings.GetColor(SYRITIAColorType.PARKING_FUEL), G.Night, G.NightDarkenFactor);
					direction.SetBrush(Color.Green, G.Night, G.NightDarkenFactor);
					break;
				case ParkingType.VehicleTruck:
					SetBrush(G.ColorSettings.GetColor(SYRITIAColorType.PARKING_VEHICLE), G.Night, G.NightDarkenFactor);
					direction.SetBrush(Color.Magenta, G.Night, G.NightDarkenFactor);
					break;
				default:
				{
					// Other types take their fill from the first comma-separated airline code,
					// trimmed, e.g. " XA, YB" looks up "XA".
					string[] aLines = taxiParking.AirlineCodes.Split(',');
					string sLine = (aLines.Length == 0) ? "..." : aLines[0].Trim();

					SetBrush(airlineSettings.GetColor(sLine), G.Night, G.NightDarkenFactor);
					direction.SetBrush(Color.Green, G.Night, G.NightDarkenFactor);
					break;
				}
			}
		}
    }
}
