/*
 * Shows a VOR or DME navaid record as a draggable outline symbol: a hexagon for a VOR, a square
 * for a DME, or both nested for a VOR with DME. doDrawing picks the size and pen from the design
 * mode, and drawShape then picks the symbol from the DmeOnly and DmePresent flags. In Approach
 * mode an ident label is added beside the symbol. Name and ShortName build display text from the
 * same record fields. Undo and redo forward to the record before moving currentState between the
 * inherited stacks, and SetColors hides the symbol at night.
 */
using System;
using System.Xml.Serialization;
using System.Drawing;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;

using UMD.HCIL.Piccolo.Nodes;
using WelnoVex.AirportDesignEditor.Forms;
using WelnoVex.Flightsim.Scenery.SceneryObject;
using WelnoVex.Flightsim.Common;

namespace WelnoVex.AirportDesignEditor.Shapes
{
	[Serializable]
	public class SYRITIAVor : SYRITIAShapeBase
	{
		readonly Vor vor;
		SYRITIAVor currentState;
		/// <summary>
		/// delta is the half-width of the square and how far the hexagon's side points reach;
		/// delta1 is the x of the hexagon's top and bottom corners. doDrawing sets both on every
		/// call.
		/// </summary>
		private float delta;
		private float delta1;
		Pen currentPen;

		public SYRITIAVor(Vor vor)
		{
			sceneryObject = vor;
			this.vor = vor;
			displayName = vor.Name;
			vor.Tag = this;
			drawn = false;
			IsDraggable = true;
			shapeType = ShapeType.Vor;
			G.Layers.AssignLayer(this);
		}

		/// <summary>
		/// Forwards with cascade true whatever is passed, then clears redo history.
		/// </summary>
		public override void Do(bool cascade)
		{
			vor.Do(true);
			SaveState();
			undoStack.Push(currentState);
			redoStack.Clear();
		}

		public override void Undo(bool cascade)
		{
			if (undoStack.Count > 0)
			{
				vor.Undo(true);
                SaveState();
                redoStack.Push(currentState);
                currentState = (SYRITIAVor)undoStack.Pop();
                RestoreState();
			}
		}

		public override void Redo(bool cascade)
		{
			if (redoStack.Count > 0)
			{
				vor.Redo(true);

				SaveState();
                undoStack.Push(currentState);
                currentState = (SYRITIAVor)redoStack.Pop();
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
        /// DmeOnly takes priority over DmePresent, so a DME-only record is labelled "DME" in either
        /// case. Example: a VOR with DME at frequency 113.9 gives the first line "VOR + DME" and
        /// the line "Freq: 113.900".
        /// </summary>
        public override string Name()
        {
			string _result;

			//all special cases
			if (vor.DmeOnly) _result = "DME";
			else _result = vor.DmePresent ? "VOR + DME" : "VOR";

			_result = $"{_result}\r\nType: {vor.VorType}\r\nIdent: {vor.Ident}\r\nName: {vor.VorName}\r\nFreq: {vor.Frequency:####.000}\r\nRange: {vor.Range} {DefinedUnits.Distance}";

			return _result;

		}

        public override string ShortName()
        {
            // Example: with DmeOnly false and DmePresent true the text is "VOR+DME", followed by
            // the type and the ident, separated by spaces.
            string _result = vor.DmeOnly ? "DME" : "VOR";

			if (vor.DmePresent) _result += "+DME";
            _result = _result + " " + vor.VorType + " " + vor.Ident;

			return _result;
		}

		public override void Draw(DrawType drawType)
		{
			base.Draw(drawType);

			// On the first draw drawn is false, so ReverseOffset is skipped.
			if (drawn)
			{
				//remove the old image
				ReverseOffset();
			}
			drawn = true;

			doDrawing(drawType);

			//set the new offset
			SetOffset();
			Repaint();
		}

		private void doDrawing(DrawType drawType)
		{
			//small symbol in airport mode, larger otherwise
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
					drawShape();
					Brush = Brushes.Transparent;
					Pen = currentPen;
					ChildrenPickable = false;

					//if in approach mode....
					if (SYRITIAEnvironment.DesignMode == SYRITIADesignMode.Approach)
					{
						//draw an ident near by
						addApproachModeData();
					}
					break;
				case DrawType.Selected:
					drawShape();
					// A locked navaid is filled with the locked-item colour, any other with the
					// selected colour; the outline ends up as the mode's pen.
					Brush = sceneryObject.LockStatus == Flightsim.Enumerations.LockStatus.Locked ? new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_LOCKED_ITEM)) : new SolidBrush(G.ColorSettings.GetColor(SYRITIAColorType.SYRITIA_SELECTED_ITEM));
					Pen = new Pen(G.ColorSettings.GetColor(SYRITIAColorType.NAVAID_NDB));
					Pen = currentPen;
					ChildrenPickable = false;

					//if in approach mode....
					if (SYRITIAEnvironment.DesignMode == SYRITIADesignMode.Approach)
					{
						//draw an ident near by
						addApproachModeData();
					}
					break;
			}
		}

		public override void SetColors()
		{
			//all we do is determine if the VOR is visible (its not drawn at night)
            Visible = !G.Night;
		}

		private void addApproachModeData()
		{
			// 150-point Arial, placed 200 units right of and 200 up from the symbol centre, which
			// is beyond the 160-unit half-width of the large symbol.
			PText t= new PText() { Text = vor.Ident, Brush = null, Font = new Font("Arial",150) ,TextBrush=Brushes.Cyan};
			t.SetOffset(200, -200);
			AddChild(t);
		}

		private void drawShape()
		{
			//the following applies....
			//if its only a DME...a rectangle with a center dot
			//if its only a VOR...in the traditional hexagon
			//if its both...the hexagon inside the DME rectangle with a center dot
			if ((vor.DmeOnly) && (vor.DmePresent))
            {
                drawDME();
            }
            else if ((!vor.DmeOnly) && (vor.DmePresent))
            {
                drawVorDme();
			}
			else
			{
				drawVor();
			}
		}

		private void drawDME()
		{
			AddRectangle(-delta, -delta, delta * 2, delta * 2);
			Brush = Brushes.Transparent;
			Pen = currentPen;

			drawCenterDot();
		}

		private void drawVor()
		{
			// With delta 20 and delta1 12 the corners are (-12,-20), (12,-20), (20,0), (12,20),
			// (-12,20) and (-20,0): a flat-topped hexagon that touches the top, bottom and sides
			// of the DME square.
			PointF[] _points = new PointF[6];
			_points[0] = new PointF(-delta1, -delta);
			_points[1] = new PointF(delta1, -delta);
			_points[2] = new PointF(delta, 0);
			_points[3] = new PointF(delta1, delta);
			_points[4] = new PointF(-delta1, delta);
			_points[5] = new PointF(-delta, 0);
			AddPolygon(_points);
			Brush = Brushes.Transparent;
			Pen = currentPen;
		}


		private void drawVorDme()
		{
			//create the DME rectangle
			AddRectangle(-delta, -delta, delta * 2, delta * 2);
			Brush = Brushes.Transparent;
			Pen = currentPen;

			PointF[] _points = new PointF[6];
			_points[0] = new PointF(-delta1, -delta);
			_points[1] = new PointF(delta1, -delta);
			_points[2] = new PointF(delta, 0);
			_points[3] = new PointF(delta1, delta);
			_points[4] = new PointF(-delta1, delta);
			_points[5] = new PointF(-delta, 0);
			// The hexagon is built as a separate child path because this shape's own path already
			// holds the square.
			PPath _vor = PPath.CreatePolygon(_points);
			_vor.Brush = null;
			_vor.Pen = currentPen;
			AddChild(_vor);

			drawCenterDot();
		}

		/// <summary>
		/// A black dot 2 units across at the origin, with no outline.
		/// </summary>
		private void drawCenterDot()
		{
			PPath _dot = PPath.CreateEllipse(-1, -1, 2, 2);
			_dot.Brush = Brushes.Black;
			_dot.Pen = null;
			AddChild(_dot);
		}
	}
}
